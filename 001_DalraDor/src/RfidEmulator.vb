' Stands in for an RFiD reader by showing a form, whose TagUpdated event, carrying a tag ID or
' Nothing, drives every tag event this class raises. At most one tag is held at a time: each
' update first removes the previous tag, then adds the new one and reports it as the best tag.
' Open creates and shows the form once, and Close and Dispose close and release it. The properties
' and the tag handler share state under SyncLock Me.
Imports System.ComponentModel
Imports System.Windows.Forms


''' <summary>
''' Interface for an RFiD reader. This uses a wrapper form to emulate an RFiD reader
''' </summary>
Public Class RfidEmulator
	Implements IRfidReader
	Implements IDisposable

	Public Event DeviceDisconnected(ByVal objSender As Object, ByVal e As EventArgs) Implements IRfidReader.DeviceDisconnected
	Public Event TagFound(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagFound

	Public Event TagAdded(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagAdded
	Public Event TagUpdated(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagUpdated
	Public Event TagRemoved(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagRemoved

	Public Event BestTagUpdated(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.BestTagUpdated
	Public Event ThresholdUpdated(ByVal objSender As Object, ByVal e As EventArgs) Implements IRfidReader.ThresholdUpdated

	Private m_blnDisposed As Boolean

	Private m_intTagTimeout As Integer
	Private m_tBestTag As Tag
	Private m_intThreshold As Integer

	''' <summary>
	''' WithEvents lets the Handles clause on the tag handler subscribe to the form; setting this to
	''' Nothing in Close also detaches that handler.
	''' </summary>
	Private WithEvents m_objRfidEmulator As frmRfidEmulator

	Public Property TagTimeout As Integer Implements IRfidReader.TagTimeout
		Get
			SyncLock Me
				Return m_intTagTimeout
			End SyncLock
		End Get
		Set(value As Integer)
			SyncLock Me
				m_intTagTimeout = value
			End SyncLock
		End Set
	End Property


	Public ReadOnly Property BestTag As Tag Implements IRfidReader.BestTag
		Get
			SyncLock Me
				Return m_tBestTag
			End SyncLock
		End Get
	End Property

	Public Property Threshold As Integer Implements IRfidReader.Threshold
		Get
			SyncLock Me
				Return m_intThreshold
			End SyncLock
		End Get
		Set(value As Integer)
			SyncLock Me
				m_intThreshold = value
			End SyncLock

			' Raised after the lock is released, and on every set, even when the value is
			' unchanged; no best tag is re-reported here.
			RaiseEvent ThresholdUpdated(Me, EventArgs.Empty)
		End Set
	End Property

	''' <summary>
	''' Defaults are a timeout of 50 and a threshold of -60.
	''' </summary>
	Public Sub New()
		m_intTagTimeout = 50
		m_tBestTag = Nothing
		m_intThreshold = -60
	End Sub

	Public Sub Open() Implements IRfidReader.Open
		' Calling Open while the form exists does nothing, so only one emulator window is ever
		' shown per instance.
		If (m_objRfidEmulator Is Nothing) Then
			Log.LogTrace("Creating RFiD reader emulator window")

			m_objRfidEmulator = New frmRfidEmulator
			m_objRfidEmulator.Show()
		End If
	End Sub

	Public Sub Close() Implements IRfidReader.Close
		If (m_objRfidEmulator IsNot Nothing) Then
			Log.LogTrace("Closing RFiD reader emulator window")

			m_objRfidEmulator.Close()
			m_objRfidEmulator.Dispose()
			m_objRfidEmulator = Nothing
		End If
	End Sub

	''' <summary>
	''' Events are raised inside SyncLock Me, so handlers run while the lock is held. Example: "A"
	''' then "B" gives TagRemoved(A), TagAdded(B), BestTagUpdated(B, True), and a following Nothing
	''' gives TagRemoved(B), BestTagUpdated(Nothing, False).
	''' </summary>
	Private Sub m_objRfidEmulator_TagUpdated(strTagID As String) Handles m_objRfidEmulator.TagUpdated
		SyncLock Me
			'Remove old tag if necessary
			If (m_tBestTag IsNot Nothing) Then
				RaiseEvent TagRemoved(Me, New TagEventArgs(m_tBestTag, True))
				m_tBestTag = Nothing
			End If

			'Is there a replacement tag (no tag is interpretted as tag removed)
			If (strTagID IsNot Nothing) Then
				' The new tag always gets RSSI 0 and timeout 50, and the events below report it as
				' above threshold without comparing it to Threshold.
				m_tBestTag = New Tag(strTagID, 0, 50)
			End If

			'Add the new tag
			If (m_tBestTag IsNot Nothing) Then
				RaiseEvent TagAdded(Me, New TagEventArgs(m_tBestTag, True))
				RaiseEvent BestTagUpdated(Me, New TagEventArgs(m_tBestTag, True))
			Else
				RaiseEvent BestTagUpdated(Me, New TagEventArgs(Nothing, False))
			End If

		End SyncLock
	End Sub

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.m_blnDisposed Then
			If disposing Then
				Close()
			End If

		End If

		' The flag is set even when disposing is False, so later calls skip Close.
		Me.m_blnDisposed = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

End Class
