' Shows two rows: the current location text and the state of the barcode device, both taken from
' the DeviceManager instance. The manager's BarcodeDeviceStatusChanged and LocationUpdated events,
' and changes to Font or Border, redraw everything into an off-screen bitmap. Invalidate then lets
' OnPaint copy that bitmap to the screen. A resize swaps the bitmap for one matching the client
' area, disposal frees it and drops the manager, and all bitmap access runs under the lock on the
' control itself.
Imports System.ComponentModel
Imports System.Drawing

Public Class LocationDisplay
  Inherits Control

  Private Const SEPARATOR_SIZE As Integer = 6

  ''' <summary>
  ''' A WithEvents field, so setting it to Nothing on disposal removes both event handlers below.
  ''' </summary>
  Private WithEvents m_dmDevices As clsDeviceManager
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

    ' Set before the initial drawing, so the first frame already shows the manager's location and
    ' device.
    m_dmDevices = DeviceManager

    If ClientSize.Width > 0 AndAlso ClientSize.Height <> 0 Then
      SyncLock Me
        m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
      End SyncLock
      RedrawBackBuffer()
    End If

  End Sub

  ''' <summary>
  ''' The bitmap must match ClientSize because OnPaint copies it unscaled at 0,0; a stale size would
  ''' leave parts of the control undrawn or clipped.
  ''' </summary>
  Private Sub LocationDisplay_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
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

  Private Sub LocationDisplay_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        m_bmpBackBuffer.Dispose()
        m_bmpBackBuffer = Nothing
      End If
    End SyncLock

    m_dmDevices = Nothing
  End Sub

  Private Sub m_dmDevices_BarcodeDeviceStatusChanged(ByVal sender As Object, ByVal e As DeviceStatusChangedEventArgs) Handles m_dmDevices.BarcodeDeviceStatusChanged
    RedrawBackBuffer()
  End Sub

  Private Sub m_dmDevices_LocationUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles m_dmDevices.LocationUpdated
    RedrawBackBuffer()
  End Sub

  ''' <summary>
  ''' Empty so no background is painted first; the buffer copy in OnPaint covers the area anyway.
  ''' </summary>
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
        Dim dataText As String

        ' The location is read once per redraw. A missing manager yields a dash here, and a
        ' manager whose Location is Nothing gets a dash in the branch below.
        If m_dmDevices IsNot Nothing Then
          dataText = m_dmDevices.Location
        Else
          dataText = "-"
        End If

        Using g As Graphics = Graphics.FromImage(m_bmpBackBuffer)
          g.Clear(Me.BackColor)

          Dim sngOffset As Single

          If m_blnBorder Then
            Using penBorder As New Pen(System.Drawing.Color.Black)
              ' Subtracting 1 keeps the rectangle's right and bottom edges inside the bitmap,
              ' since DrawRectangle spans one pixel more than the given size.
              g.DrawRectangle(penBorder, New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1))
            End Using
            sngOffset = 1
          End If

          sizeLabelText1 = g.MeasureString("Location:", Me.Font)
          sizeLabelText2 = g.MeasureString("Status:", Me.Font)
          ' Uses the wider of the two labels, so the location text and the status text line up.
          sngMaxLabelX = sizeLabelText1.Width
          If sizeLabelText2.Width > sngMaxLabelX Then
            sngMaxLabelX = sizeLabelText2.Width
          End If

          Using sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.LineAlignment = StringAlignment.Center

            Using fore As New SolidBrush(Color.Black)

              ' Rows split the inner height in two. Without a border on a 30-pixel-high control,
              ' the offset is 0, rows are 15 high, the top row starts at y=0 and the bottom row at
              ' y=15.
              rectDraw = New RectangleF(sngOffset, sngOffset, sngMaxLabelX, (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString("Location:", Me.Font, fore, rectDraw, sf)

              rectDraw = New RectangleF(sngOffset, ((ClientSize.Height - (sngOffset * 2)) / 2) + sngOffset, sngMaxLabelX, (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString("Status:", Me.Font, fore, rectDraw, sf)

            End Using

            If dataText Is Nothing Then

              Using fore As New SolidBrush(Color.Black)
                ' The value column starts at label width + 6 + offset and runs to the inner right
                ' edge.
                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                g.DrawString("-", Me.Font, fore, rectDraw, sf)
              End Using

            Else

              Using fore As New SolidBrush(Color.Black)
                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                ' This thread already holds the same lock from the top of the method, so
                ' re-entering it does not block.
                SyncLock Me
                  g.DrawString(dataText, Me.Font, fore, rectDraw, sf)
                End SyncLock
              End Using

            End If

            ' The status row shows No device in red when there is no manager or no barcode device,
            ' and OK in green otherwise.
            If m_dmDevices Is Nothing OrElse m_dmDevices.BarcodeDevice Is Nothing Then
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

        ' Queues a paint, so the new buffer reaches the screen through OnPaint.
        Invalidate()
      End If
    End SyncLock

  End Sub

End Class
