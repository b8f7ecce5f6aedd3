' Defines the tag record and the event arguments shared by the reader classes. A Tag keeps a fixed
' ID plus an RSSI and a countdown Timeout that only code in the same assembly can set. Each access
' to these is synchronized on the tag itself. TagEventArgs pairs a tag, which may be Nothing, with
' whether it met the reader's threshold when the event was raised.
Imports System.Threading


Public Class TagEventArgs
	Inherits EventArgs

	Private m_tTag As Tag
	Private m_blnAboveThreshold As Boolean

	Public ReadOnly Property Tag As Tag
		Get
			Return m_tTag
		End Get
	End Property

	Public ReadOnly Property AboveThreshold As Boolean
		Get
			Return m_blnAboveThreshold
		End Get
	End Property

	Friend Sub New(ByVal tTag As Tag, ByVal blnAboveThreshold As Boolean)
		m_tTag = tTag
		m_blnAboveThreshold = blnAboveThreshold
	End Sub

End Class


Public Class Tag

	Private m_strTagID As String
	Private m_intRSSI As Integer
	Private m_intTimeout As Integer

	Public ReadOnly Property TagID As String
		Get
			SyncLock Me
				Return m_strTagID
			End SyncLock
		End Get
	End Property

	Public Property RSSI As Integer
		Get
			SyncLock Me
				Return m_intRSSI
			End SyncLock
		End Get
		Friend Set(ByVal intRSSI As Integer)
			SyncLock Me
				m_intRSSI = intRSSI
			End SyncLock
		End Set
	End Property

	''' <summary>
	''' Counted down by the FX7500 timer and reset by each read, while the emulator sets it once at
	''' creation.
	''' </summary>
	Public Property Timeout As Integer
		Get
			SyncLock Me
				Return m_intTimeout
			End SyncLock
		End Get
		Friend Set(ByVal intTimeout As Integer)
			SyncLock Me
				m_intTimeout = intTimeout
			End SyncLock
		End Set
	End Property

	Friend Sub New(ByVal strTagID As String, ByVal intRSSI As Integer, ByVal intTimeout As Integer)
		m_strTagID = strTagID
		m_intRSSI = intRSSI
		m_intTimeout = intTimeout
	End Sub

End Class
