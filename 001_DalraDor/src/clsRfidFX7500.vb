Imports Symbol.RFID3

''' <summary>
''' Keeps one entry per tag ID read within the timeout. The best tag is the highest RSSI whatever
''' the threshold, and the event flag tells whether it passes.
''' </summary>
Public Class clsRfidFX7500
    Implements IRfidReader
    Implements IDisposable

    Public Event DeviceDisconnected(ByVal sender As Object, ByVal e As EventArgs) Implements IRfidReader.DeviceDisconnected

    Public Event TagFound(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagFound
    Public Event TagAdded(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagAdded
    Public Event TagUpdated(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagUpdated
    Public Event TagRemoved(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagRemoved
    Public Event BestTagUpdated(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.BestTagUpdated
    Public Event ThresholdUpdated(ByVal sender As Object, ByVal ea As System.EventArgs) Implements IRfidReader.ThresholdUpdated

    Private m_rrReader As RFIDReader

    Private m_blnDisposed As Boolean
    Private m_lstTags As New List(Of Tag)

    ''' <summary>
    ''' Starts at construction, even before Open, and ticks every 100 ms on a thread-pool thread.
    ''' One timeout unit is therefore one tick.
    ''' </summary>
    Private m_tTagTimer As New System.Threading.Timer(AddressOf TagTimerCallback, Nothing, 100I, 100I)

    Private m_strReaderHost As String

    ''' <summary>
    ''' In ticks of 100 ms, so the default of 50 is 5 seconds after the last read.
    ''' </summary>
    Private m_intTagTimeout As Integer = 50I

    Private m_tBestTag As Tag = Nothing
    ''' <summary>
    ''' Compared with &gt;=, so a read of exactly -60 passes.
    ''' </summary>
    Private m_intThreshold As Integer = -60I

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the tag timeout.  (Expects tag timeout in tenths of a second.)
    ''' </summary>
    ''' <value>The current tag timeout.</value>
    ''' <remarks>Default is 50.</remarks>
    Public Property TagTimeout() As Integer Implements IRfidReader.TagTimeout
        Get
            SyncLock Me
                Return m_intTagTimeout
            End SyncLock
        End Get
        Set(ByVal value As Integer)
            SyncLock Me
                ' Applies only to later reads. Tags already listed keep their remaining count
                ' until read again.
                m_intTagTimeout = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Gets the tag with the best read.
    ''' </summary>
    ''' <value>The best read tag.</value>
    Public ReadOnly Property BestTag() As Tag Implements IRfidReader.BestTag
        Get
            SyncLock Me
                Return m_tBestTag
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the tag read threshold.
    ''' </summary>
    ''' <value>The tag read threshold.</value>
    ''' <remarks>Value is expected to be between -65 and -40.  Default is -60.</remarks>
    Public Property Threshold() As Integer Implements IRfidReader.Threshold
        Get
            SyncLock Me
                Return m_intThreshold
            End SyncLock
        End Get
        Set(ByVal value As Integer)
            SyncLock Me
                m_intThreshold = value
            End SyncLock

            ' Recomputing makes BestTagUpdated fire with a pass flag for the new threshold, even
            ' when no tag is being read.
            RaiseEvent ThresholdUpdated(Me, System.EventArgs.Empty)

            'update the best tag with the new threshold
            UpdateBestTag()
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Creates a new instance of the clsRfidFX7500 class.
    ''' </summary>
    Public Sub New(ByVal strReaderHost As String)
        m_strReaderHost = strReaderHost
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Opens the RFID reader.
    ''' </summary>
    Public Sub Open() Implements IRfidReader.Open
        'if the reader is nothing, start a new instance
        If m_rrReader Is Nothing Then
            m_rrReader = New RFIDReader(m_strReaderHost, 0UI, 0UI)
            m_rrReader.Connect()

            ' OnRead takes the tag from ReadEventData.TagData, so tag data must be attached to the
            ' read event.
            AddHandler m_rrReader.Events.ReadNotify, AddressOf OnRead
            m_rrReader.Events.AttachTagDataWithReadEvent = True

            ' Inventory starts last, after the handler is attached, so early reads reach OnRead.
            m_rrReader.Actions.Inventory.Perform()
        End If
    End Sub
    ''' <summary>
    ''' Closes the RFID reader.
    ''' </summary>
    Public Sub Close() Implements IRfidReader.Close
        'if the reader is connected, disconnect and stop reading; then set the reader to nothing
        If m_rrReader IsNot Nothing AndAlso m_rrReader.IsConnected = True Then
            ' Shutdown runs in the reverse order of Open.
            m_rrReader.Actions.Inventory.Stop()
            m_rrReader.Events.AttachTagDataWithReadEvent = False

            RemoveHandler m_rrReader.Events.ReadNotify, AddressOf OnRead
            m_rrReader.Disconnect()
        End If

        ' A reader that dropped or never connected is let go too, so a later Open connects anew.
        m_rrReader = Nothing
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Handles the reader's ReadNotify event.
    ''' </summary>
    Private Sub OnRead(ByVal sender As Object, ByVal e As Events.ReadEventArgs)
        ' Each read resets the tag's countdown to the full TagTimeout. TagAdded or TagUpdated,
        ' then BestTagUpdated, fire before TagFound.
        Dim tTag As Tag = AddUpdateTag(e.ReadEventData.TagData.TagID, e.ReadEventData.TagData.PeakRSSI, TagTimeout)

        RaiseEvent TagFound(Me, New TagEventArgs(tTag, tTag.RSSI >= Threshold))
    End Sub

    ''' <summary>
    ''' Calls RunTagTimer().
    ''' </summary>
    Private Sub TagTimerCallback(ByVal state As Object)
        RunTagTimer()
    End Sub

    ''' <summary>
    ''' Adds or updates a tag in the list.
    ''' </summary>
    ''' <param name="strTagID">The ID of the read tag.</param>
    ''' <param name="intRSSI">The read's RSSI.</param>
    ''' <param name="intTimeout">The tag's timeout.</param>
    ''' <returns>The added or updated tag.</returns>
    Private Function AddUpdateTag(ByVal strTagID As String, ByVal intRSSI As Integer, ByVal intTimeout As Integer) As Tag
        Dim tTag As Tag = Nothing
        Dim tOld As Tag = Nothing

        ' The loop does not stop on a match. A tag is only added when no match exists, so each ID
        ' appears at most once.
        SyncLock m_lstTags
            'for each tag in the list
            For Each tTag In m_lstTags
                'if the tag's ID exists, set old tag, and update
                If tTag.TagID = strTagID Then
                    tOld = tTag

                    tTag.RSSI = intRSSI
                    tTag.Timeout = intTimeout
                End If
            Next

            'if the old tag is nothing, create and add a new tag
            If tOld Is Nothing Then
                tTag = New Tag(strTagID, intRSSI, intTimeout)

                m_lstTags.Add(tTag)
            End If
        End SyncLock

        'if there was an old tag
        If tOld IsNot Nothing Then
            ' Events are raised after the list lock is released.
            RaiseEvent TagUpdated(Me, New TagEventArgs(tOld, tOld.RSSI >= Threshold))

            AddUpdateTag = tOld
            'otherwise if there was a new tag added
        ElseIf tTag IsNot Nothing Then
            'raise a tag added event
            RaiseEvent TagAdded(Me, New TagEventArgs(tTag, tTag.RSSI >= Threshold))

            AddUpdateTag = tTag
        End If

        'update the best tag
        UpdateBestTag()
    End Function

    ''' <summary>
    ''' Runs the timer for the tag timeouts.
    ''' </summary>
    Private Sub RunTagTimer()
        Dim blnBestTag As Boolean
        'create a new empty removed list
        Dim lstRemoved As New List(Of Tag)
        Dim tTag As Tag

        'lock this list as everything happens in here
        SyncLock m_lstTags
            'for each tag, decrease the timeout and add any timed out tags to the removed tag list
            For Each tTag In m_lstTags
                ' With the default 50, a tag unread for 50 ticks (5 s) is removed. A timeout of
                ' zero or less is removed on the next tick.
                tTag.Timeout -= 1

                If tTag.Timeout <= 0I Then
                    lstRemoved.Add(tTag)
                End If
            Next

            'for each tag in the removed list, remove it, and remember if it was the best tag
            For Each tTag In lstRemoved
                m_lstTags.Remove(tTag)

                If m_tBestTag Is tTag Then
                    blnBestTag = True
                End If
            Next
        End SyncLock

        'if the best tag was removed, find a new one
        If blnBestTag = True Then
            UpdateBestTag()
        End If

        'for every tag in the removed list, raise a tag removed event for that tag
        For Each tTag In lstRemoved
            RaiseEvent TagRemoved(Me, New TagEventArgs(tTag, tTag.RSSI >= Threshold))
        Next
    End Sub

    ''' <summary>
    ''' Determines the tag with the best read.
    ''' </summary>
    Private Sub UpdateBestTag()
        ' Starting at MinValue lets any tag qualify. With the strict >, the earliest-added tag
        ' wins a tie.
        Dim intBestRSSI As Integer = Integer.MinValue

        Dim tBestTag As Tag = Nothing
        Dim tTag As Tag

        SyncLock m_lstTags
            'for each tag in the list, set the tag as the current best read tag, if it is the best tag
            For Each tTag In m_lstTags
                If tTag.RSSI > intBestRSSI Then
                    intBestRSSI = tTag.RSSI
                    tBestTag = tTag
                End If
            Next
        End SyncLock

        ' The best tag is kept whether or not it passes the threshold.
        SyncLock Me
            m_tBestTag = tBestTag
        End SyncLock

        'if the best tag isn't nothing, and it at or above threshold RSSI, throw the best tag ret true
        If tBestTag IsNot Nothing AndAlso tBestTag.RSSI >= Threshold Then
            RaiseEvent BestTagUpdated(Me, New TagEventArgs(tBestTag, True))
        ElseIf tBestTag IsNot Nothing Then
            RaiseEvent BestTagUpdated(Me, New TagEventArgs(tBestTag, False))
            'otherwise if the best tag is nothing, throw a null best tag
        Else
            RaiseEvent BestTagUpdated(Me, New TagEventArgs(Nothing, False))
        End If
    End Sub

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        'if this class has not been disposed of yet
        If m_blnDisposed = False Then
            'if this is running in an attempt to release memory
            If disposing Then
                'dispose of class items
                Close()
                m_tTagTimer.Dispose()
            End If
        End If

        'mark this class as disposed of
        m_blnDisposed = True
    End Sub

    ''' <summary>
    ''' Initiates clsRfidFX7500 disposal.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        'calls the private dispose sub with dispose vaue
        Dispose(True)
        'suppress this class's finalize method
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
