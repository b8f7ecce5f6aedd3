' Wraps a Symbol RFID3 reader at a given host, keeps a list of the tags it has seen, ages them out
' and tracks the strongest. Open connects, attaches the read and status handlers and starts
' inventory. Each read goes through OnRead to AddUpdateTag, which updates or adds the tag, raises
' TagUpdated or TagAdded, recomputes the best tag, and then TagFound is raised. A timer ticking
' every 100 ms counts each tag's Timeout down and drops tags that reach zero. The tag list is
' guarded by its own lock and the settings and best tag by Me, with events raised outside the list
' lock.
Imports System.ComponentModel
Imports System.Threading

Imports Symbol.RFID3


''' <summary>
''' Interface for the Symbol FX7500 RFiD reader
''' </summary>
Public Class RfidFX7500
	Implements IRfidReader
	Implements IDisposable

	Public Event DeviceDisconnected(ByVal objSender As Object, ByVal e As EventArgs) Implements IRfidReader.DeviceDisconnected
	Public Event TagFound(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagFound

	Public Event TagAdded(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagAdded
	Public Event TagUpdated(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagUpdated
	Public Event TagRemoved(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.TagRemoved

	Public Event BestTagUpdated(ByVal objSender As Object, ByVal e As TagEventArgs) Implements IRfidReader.BestTagUpdated
	Public Event ThresholdUpdated(ByVal objSender As Object, ByVal e As EventArgs) Implements IRfidReader.ThresholdUpdated

	Private m_rrReader As RFIDReader

	Private m_blnDisposed As Boolean

	Private m_lstTags As New List(Of Tag)
	''' <summary>
	''' The timer starts at construction, before Open, first firing after 100 ms and then every 100
	''' ms on a thread-pool thread. Timeout therefore counts ticks, so the default of 50 drops a tag
	''' after about 5 seconds without reads.
	''' </summary>
	Private m_tTagTimer As New System.Threading.Timer(New TimerCallback(AddressOf TagTimerCallback), Nothing, 100, 100)

	Private m_strReaderHost As String
	Private m_intTagTimeout As Integer
	Private m_tBestTag As Tag
	''' <summary>
	''' Compared with &gt;= against a tag's RSSI: with the default -60, a tag at -55 is above and
	''' one at -65 is below.
	''' </summary>
	Private m_intThreshold As Integer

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

			RaiseEvent ThresholdUpdated(Me, EventArgs.Empty)

			' Recomputes the best tag so that BestTagUpdated reports AboveThreshold against the
			' new threshold.
			UpdateBestTag()
		End Set
	End Property

	Public Sub New(ByVal strReaderHost As String)
		m_intTagTimeout = 50
		m_tBestTag = Nothing
		m_intThreshold = -60
		m_strReaderHost = strReaderHost
	End Sub

	Public Sub Open() Implements IRfidReader.Open
		If (m_rrReader Is Nothing) Then
			Log.LogTrace("Loading FX7500 RFiD reader")

			m_rrReader = New RFIDReader(m_strReaderHost, 0, 2000)

			Log.LogTrace("Connecting to FX7500 RFiD reader")
			m_rrReader.Connect()

			' The handlers are attached only after Connect succeeds. AttachTagDataWithReadEvent
			' makes each read event carry the tag data that OnRead takes from
			' e.ReadEventData.TagData.
			AddHandler m_rrReader.Events.ReadNotify, AddressOf OnRead
			AddHandler m_rrReader.Events.StatusNotify, AddressOf OnStatus

			m_rrReader.Events.AttachTagDataWithReadEvent = True

			Log.LogTrace("Starting inventory on FX7500 RFiD reader")
			m_rrReader.Actions.Inventory.Perform()
		End If
	End Sub

	Public Sub Close() Implements IRfidReader.Close
		' A reader that dropped or never connected is let go too, so a later Open connects anew.
		If (m_rrReader IsNot Nothing) Then
			Log.LogTrace("Stopping inventory on FX7500 RFiD reader")
			' Failures here, as on a reader that is no longer connected, are ignored so the
			' handlers are still removed and the reader is still disconnected.
			Try
				m_rrReader.Actions.Inventory.Stop()
				m_rrReader.Events.AttachTagDataWithReadEvent = False
			Catch exErr As Exception
			End Try

			RemoveHandler m_rrReader.Events.ReadNotify, AddressOf OnRead
			RemoveHandler m_rrReader.Events.StatusNotify, AddressOf OnStatus

			Log.LogTrace("Disconnecting FX7500 RFiD reader")
			Try
				m_rrReader.Disconnect()
			Catch exErr As Exception
			End Try

			m_rrReader = Nothing
		End If
	End Sub

	Private Sub OnRead(ByVal sender As Object, ByVal e As Events.ReadEventArgs)
		' Passing the current TagTimeout resets the tag's countdown on every read. TagFound comes
		' after the Added or Updated and BestTagUpdated events that AddUpdateTag raises.
		Dim tTag As Tag = AddUpdateTag(e.ReadEventData.TagData.TagID, e.ReadEventData.TagData.PeakRSSI, TagTimeout)
		RaiseEvent TagFound(Me, New TagEventArgs(tTag, tTag.RSSI >= Threshold))
	End Sub

	Private Sub OnStatus(ByVal sender As Object, ByVal e As Events.StatusEventArgs)
		Log.LogTrace("FX7500 RFiD reader status updated")

		' Close sets m_rrReader to Nothing and removes this handler, so a lost connection is
		' reported once.
		If (m_rrReader IsNot Nothing) AndAlso (Not m_rrReader.IsConnected) Then
			Log.LogTrace("FX7500 RFiD reader disconnected unexpectedly")
			Close()

			RaiseEvent DeviceDisconnected(Me, EventArgs.Empty)
		End If
	End Sub

	Private Sub TagTimerCallback(ByVal state As Object)
		RunTagTimer()
	End Sub

	Private Function AddUpdateTag(ByVal strTagID As String, ByVal intRSSI As Integer, ByVal intTimeout As Integer) As Tag
		Dim tTag As Tag = Nothing
		Dim tTagOld As Tag = Nothing
		Dim tRet As Tag = Nothing

		SyncLock m_lstTags

			'Look for existing tag
			For Each tTag In m_lstTags
				' The loop does not stop at a match, and tTagOld ends as the last entry with this
				' ID. Tags are only added when no entry matches, so each ID occurs once.
				If (tTag.TagID = strTagID) Then
					tTagOld = tTag
					tTag.RSSI = intRSSI
					tTag.Timeout = intTimeout
				End If
			Next

			'Add new tag
			If (tTagOld Is Nothing) Then
				tTag = New Tag(strTagID, intRSSI, intTimeout)
				m_lstTags.Add(tTag)
			End If

		End SyncLock

		' Events are raised after the list lock is released, so handlers can call back into the
		' reader without holding it.
		If (tTagOld IsNot Nothing) Then
			RaiseEvent TagUpdated(Me, New TagEventArgs(tTagOld, tTagOld.RSSI >= Threshold))
			tRet = tTagOld
		ElseIf (tTag IsNot Nothing) Then
			RaiseEvent TagAdded(Me, New TagEventArgs(tTag, tTag.RSSI >= Threshold))
			tRet = tTag
		End If

		' Runs on every read, so BestTagUpdated fires for each read even when the best tag is
		' unchanged.
		UpdateBestTag()

		Return tRet
	End Function

	Private Sub RunTagTimer()
		Dim blnTagChanged As Boolean
		Dim lstTagsToRemove As New List(Of Tag)
		Dim tTag As Tag

		SyncLock m_lstTags

			'Decrement all tag timeout values
			For Each tTag In m_lstTags
				' Example: a tag added with Timeout 50 and never read again reaches 0 on the 50th
				' tick and is removed on that tick.
				tTag.Timeout -= 1
				If (tTag.Timeout <= 0) Then
					lstTagsToRemove.Add(tTag)
				End If
			Next

			'Remove any tags that have timed out
			For Each tTag In lstTagsToRemove
				' Removals are collected first and applied here, because removing from m_lstTags
				' while enumerating it would throw.
				m_lstTags.Remove(tTag)

				' The best tag is recomputed only when the removed tag was the best one.
				If (m_tBestTag Is tTag) Then
					blnTagChanged = True
				End If
			Next

		End SyncLock

		If (blnTagChanged) Then
			UpdateBestTag()
		End If

		' TagRemoved is raised after any BestTagUpdated for the same tick.
		For Each tTag In lstTagsToRemove
			RaiseEvent TagRemoved(Me, New TagEventArgs(tTag, tTag.RSSI >= Threshold))
		Next
	End Sub

	Private Sub UpdateBestTag()
		Dim tTag As Tag
		Dim tBestTag As Tag = Nothing
		' Starting at Integer.MinValue lets any tag win. The strict > keeps the earlier tag on
		' ties.
		Dim intBestRSSI As Integer = Integer.MinValue

		SyncLock m_lstTags

			'Find strongest tag
			For Each tTag In m_lstTags
				If (tTag.RSSI > intBestRSSI) Then
					intBestRSSI = tTag.RSSI
					tBestTag = tTag
				End If
			Next

		End SyncLock

		SyncLock Me
			m_tBestTag = tBestTag
		End SyncLock

		' Example with threshold -60: a best tag at -50 is reported with True, one at -70 with
		' False, and an empty list gives Nothing with False.
		If (tBestTag IsNot Nothing) AndAlso (tBestTag.RSSI >= Threshold) Then
			RaiseEvent BestTagUpdated(Me, New TagEventArgs(tBestTag, True))
		ElseIf (tBestTag IsNot Nothing) Then
			RaiseEvent BestTagUpdated(Me, New TagEventArgs(tBestTag, False))
		Else
			RaiseEvent BestTagUpdated(Me, New TagEventArgs(Nothing, False))
		End If

	End Sub

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.m_blnDisposed Then
			If disposing Then
				Close()
				' The timer is stopped only by an explicit Dispose, and Close leaves it running.
				m_tTagTimer.Dispose()
			End If

		End If

		Me.m_blnDisposed = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

End Class
