''' <summary>
''' Stands in for a reader by showing frmRfidEmulator. Each ID sent by the form replaces the single
''' best tag. No list is kept and no timeout countdown runs.
''' </summary>
Public Class clsRfidEmulator
    Implements IRfidReader
    Implements IDisposable

    Public Event DeviceDisconnected(ByVal sender As Object, ByVal e As EventArgs) Implements IRfidReader.DeviceDisconnected

    Public Event TagFound(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagFound
    Public Event TagAdded(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagAdded
    Public Event TagUpdated(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagUpdated
    Public Event TagRemoved(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.TagRemoved
    Public Event BestTagUpdated(ByVal sender As Object, ByVal teaEventArgs As TagEventArgs) Implements IRfidReader.BestTagUpdated
    Public Event ThresholdUpdated(ByVal sender As Object, ByVal ea As System.EventArgs) Implements IRfidReader.ThresholdUpdated

    Private m_blnDisposed As Boolean

    ''' <summary>
    ''' Stored only. Nothing in this class counts it down or removes tags.
    ''' </summary>
    Private m_intTagTimeout As Integer = 50I

    Private m_tBestTag As Tag = Nothing
    ''' <summary>
    ''' Stored and reported only. Emulated tags are always flagged as passing, whatever this value
    ''' is.
    ''' </summary>
    Private m_intThreshold As Integer = -60I

    Private WithEvents m_objRfidEmulator As frmRfidEmulator

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the tag timeout.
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

            ' Raised after the lock is released, and raised even when the value did not change.
            RaiseEvent ThresholdUpdated(Me, System.EventArgs.Empty)
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Opens the RFID reader.
    ''' </summary>
    Public Sub Open() Implements IRfidReader.Open
        'if the emulator is closed (not shown), create and show it
        If m_objRfidEmulator Is Nothing Then
            ' Assigning the WithEvents field hooks TagUpdated. A second Open while the form exists
            ' does nothing.
            m_objRfidEmulator = New frmRfidEmulator
            m_objRfidEmulator.Show()
        End If
    End Sub
    ''' <summary>
    ''' Closes the RFID reader.
    ''' </summary>
    Public Sub Close() Implements IRfidReader.Close
        'if the emulator isn't closed (isn't null), dispose and set to null
        If m_objRfidEmulator IsNot Nothing Then
            m_objRfidEmulator.Dispose()
            ' Clearing the field lets the next Open create a fresh form, and unhooks the old
            ' form's handler.
            m_objRfidEmulator = Nothing
        End If
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Handles the emulator's TagUpdated event.
    ''' </summary>
    ''' <param name="strTagID">The ID of the read tag to add or update.</param>
    Private Sub m_objRfidEmulator_TagUpdated(ByVal strTagID As String) Handles m_objRfidEmulator.TagUpdated
        ' Events are raised inside the lock, so BestTag readers on other threads wait until all of
        ' them finish.
        SyncLock Me
            'if the best tag exists, remove it
            If m_tBestTag IsNot Nothing Then
                ' Only one tag exists at a time. The previous tag is reported removed even when
                ' the new ID is the same.
                RaiseEvent TagRemoved(Me, New TagEventArgs(m_tBestTag, True))

                m_tBestTag = Nothing
            End If

            'if the tag ID isn't nothing, create a new tag with placeholder numbers
            If strTagID IsNot Nothing Then
                ' The RSSI of 0 and timeout of 50 are fixed values.
                m_tBestTag = New Tag(strTagID, 0I, 50I)
            End If

            'if the best tag isn't nothing, add it and set it as the best tag
            If m_tBestTag IsNot Nothing Then
                RaiseEvent TagAdded(Me, New TagEventArgs(m_tBestTag, True))
                RaiseEvent BestTagUpdated(Me, New TagEventArgs(m_tBestTag, True))
                'if the best tag is nothing, throw a null best tag
            Else
                ' A Nothing ID clears the tag. Listeners get TagRemoved for any old tag, then
                ' BestTagUpdated with no tag.
                RaiseEvent BestTagUpdated(Me, New TagEventArgs(Nothing, False))
            End If
        End SyncLock
    End Sub

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Close runs only when disposing is True. The flag makes later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        'if this class has not been disposed of yet
        If m_blnDisposed = False Then
            'if this is running in an attempt to release memory
            If disposing Then
                'dispose of class items
                Close()
            End If
        End If

        'mark this class as disposed of
        m_blnDisposed = True
    End Sub

    ''' <summary>
    ''' Initiates clsRfidEmulator disposal.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        'calls the private dispose sub with dispose vaue
        Dispose(True)
        'suppress this class's finalize method
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
