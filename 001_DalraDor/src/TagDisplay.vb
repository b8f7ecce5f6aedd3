' Shows two rows: the stillage name for the current tag and the state of the RFID device. The tag
' comes from the DeviceManager instance and is turned into a name with DataStore.GetStillageName.
' The display therefore redraws both when the manager reports a tag or RFID status change and when
' the application messenger reports that stillage names changed. Each redraw renders into an
' off-screen bitmap that OnPaint copies to the screen. A resize replaces the bitmap, disposal
' frees it and drops both event sources, and all bitmap access takes the lock on the control
' itself.
Imports System.ComponentModel
Imports System.Drawing

Public Class TagDisplay
  Inherits Control

  Private Const SEPARATOR_SIZE As Integer = 6

  Private WithEvents m_dmDevices As clsDeviceManager
  ''' <summary>
  ''' A second event source, used here only so that renamed stillages are redrawn with their new
  ''' name.
  ''' </summary>
  Private WithEvents m_amMessenger As clsApplicationMessenger
  Private m_bmpBackBuffer As Bitmap
  Private m_blnBorder As Boolean = True

  Public Overrides Property Font() As System.Drawing.Font
    Get
      Return MyBase.Font
    End Get
    Set(ByVal value As System.Drawing.Font)
      MyBase.Font = value
      RedrawBackBuffer()
    End Set
  End Property

  <DefaultValue(True)> _
  Public Property Border() As Boolean
    Get
      Return m_blnBorder
    End Get
    Set(ByVal value As Boolean)
      m_blnBorder = value
      RedrawBackBuffer()
    End Set
  End Property

  Public Sub New()

    m_dmDevices = DeviceManager

    If ClientSize.Width > 0 AndAlso ClientSize.Height <> 0 Then
      SyncLock Me
        m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
      End SyncLock
      RedrawBackBuffer()
    End If

    ' Hooked after the initial drawing, so messenger events reach this control only from this
    ' point of construction onward.
    m_amMessenger = clsApplicationMessenger.Instance

  End Sub

  Private Sub TagDisplay_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        m_bmpBackBuffer.Dispose()
        m_bmpBackBuffer = Nothing
      End If
      ' A Bitmap cannot have a zero width or height, so a control sized to nothing has no buffer.
      If ClientSize.Width > 0 AndAlso ClientSize.Height > 0 Then m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
    End SyncLock

    RedrawBackBuffer()
  End Sub

  Private Sub TagDisplay_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        m_bmpBackBuffer.Dispose()
        m_bmpBackBuffer = Nothing
      End If
    End SyncLock

    ' Clearing the WithEvents fields unhooks the device manager and messenger handlers after
    ' disposal.
    m_dmDevices = Nothing
    m_amMessenger = Nothing
  End Sub

  Private Sub m_dmDevices_RfidDeviceStatusChanged(ByVal sender As Object, ByVal e As DeviceStatusChangedEventArgs) Handles m_dmDevices.RfidDeviceStatusChanged
    RedrawBackBuffer()
  End Sub

  Private Sub m_dmDevices_TagUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles m_dmDevices.TagUpdated
    RedrawBackBuffer()
  End Sub

  ''' <summary>
  ''' The tag can stay the same while its name changes, so the name lookup must run again.
  ''' </summary>
  Private Sub m_amMessenger_OnStillageNamesChanged() Handles m_amMessenger.OnStillageNamesChanged
    RedrawBackBuffer()
  End Sub

  Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        e.Graphics.DrawImageUnscaled(m_bmpBackBuffer, 0, 0)
      End If
    End SyncLock
  End Sub

  Private Sub RedrawBackBuffer()

    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then

        Dim rectDraw As RectangleF
        Dim sngMaxLabelX As Single
        Dim sizeLabelText1 As SizeF
        Dim sizeLabelText2 As SizeF
        Dim strDisplayValue As String

        ' With no manager or no tag, the value is a dash; otherwise the name is looked up again on
        ' every redraw rather than kept.
        If m_dmDevices IsNot Nothing AndAlso _
           m_dmDevices.Tag IsNot Nothing Then
          strDisplayValue = DataStore.GetStillageName(m_dmDevices.Tag)
        Else
          strDisplayValue = "-"
        End If

        Using g As Graphics = Graphics.FromImage(m_bmpBackBuffer)
          g.Clear(Me.BackColor)

          Dim sngOffset As Single

          If m_blnBorder Then
            Using penBorder As New Pen(System.Drawing.Color.Black)
              ' Reduced by 1 so the one-pixel-wider outline drawn by DrawRectangle stays inside
              ' the bitmap.
              g.DrawRectangle(penBorder, New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1))
            End Using
            sngOffset = 1
          End If

          sizeLabelText1 = g.MeasureString("Tag:", Me.Font)
          sizeLabelText2 = g.MeasureString("Status:", Me.Font)
          ' Uses the wider of Tag: and Status:, so the value and the status start at the same x.
          sngMaxLabelX = sizeLabelText1.Width
          If sizeLabelText2.Width > sngMaxLabelX Then
            sngMaxLabelX = sizeLabelText2.Width
          End If

          Using sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.LineAlignment = StringAlignment.Center

            Using fore As New SolidBrush(Color.Black)

              ' Each row is half the inner height. A 120x40 control with a border gives rows 19
              ' high, at y=1 and y=20.
              rectDraw = New RectangleF(sngOffset, sngOffset, sngMaxLabelX, (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString("Tag:", Me.Font, fore, rectDraw, sf)

              rectDraw = New RectangleF(sngOffset, ((ClientSize.Height - (sngOffset * 2)) / 2) + sngOffset, sngMaxLabelX, (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString("Status:", Me.Font, fore, rectDraw, sf)

            End Using

            Using fore As New SolidBrush(Color.Black)
              ' The tag value is always drawn in black, with no separate colour for a missing tag.
              rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString(strDisplayValue, Me.Font, fore, rectDraw, sf)
            End Using

            ' The status row checks only for an RFID device: red No device without one, green OK
            ' with one.
            If m_dmDevices Is Nothing OrElse m_dmDevices.RfidDevice Is Nothing Then
              Using fore As New SolidBrush(Color.Red)
                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, ((ClientSize.Height - (sngOffset * 2)) / 2) + sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                g.DrawString("No device", Me.Font, fore, rectDraw, sf)
              End Using
            Else
              Using fore As New SolidBrush(Color.Green)
                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, ((ClientSize.Height - (sngOffset * 2)) / 2) + sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                g.DrawString("OK", Me.Font, fore, rectDraw, sf)
              End Using
            End If

          End Using

          g.Flush()
        End Using

        ' Queues a paint, so OnPaint copies this buffer to the screen.
        Invalidate()
      End If
    End SyncLock

  End Sub

End Class
