' Shows two rows: the current height and the state of the analog device, both read from the
' DeviceManager instance. The manager's AnalogDeviceStatusChanged and HeightUpdated events, and
' changes to Font or Border, redraw the whole picture into an off-screen bitmap. Invalidate then
' lets OnPaint copy that bitmap to the screen. The bitmap is rebuilt on resize and freed on
' disposal, and every access to it takes the lock on the control itself.
Imports System.ComponentModel
Imports System.Drawing

Public Class HeightDisplay
  Inherits Control

  ''' <summary>
  ''' Gap in pixels between the label column and the value column.
  ''' </summary>
  Private Const SEPARATOR_SIZE As Integer = 6

  ''' <summary>
  ''' WithEvents, so the handlers below follow whichever manager is assigned, and clearing the field
  ''' on disposal stops them.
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

    ' Assigned before the first drawing, so the initial frame already reflects the manager's
    ' height and device.
    m_dmDevices = DeviceManager

    If ClientSize.Width > 0 AndAlso ClientSize.Height <> 0 Then
      SyncLock Me
        m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
      End SyncLock
      RedrawBackBuffer()
    End If

  End Sub

  ''' <summary>
  ''' The old bitmap is disposed before it is replaced, so its GDI resources are not held until
  ''' garbage collection.
  ''' </summary>
  Private Sub HeightDisplay_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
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

  Private Sub HeightDisplay_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        m_bmpBackBuffer.Dispose()
        m_bmpBackBuffer = Nothing
      End If
    End SyncLock

    m_dmDevices = Nothing
  End Sub

  Private Sub m_dmDevices_AnalogDeviceStatusChanged(ByVal sender As Object, ByVal e As DeviceStatusChangedEventArgs) Handles m_dmDevices.AnalogDeviceStatusChanged
    RedrawBackBuffer()
  End Sub

  Private Sub m_dmDevices_HeightUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles m_dmDevices.HeightUpdated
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

  ''' <summary>
  ''' Rebuilds the whole image on every call (clear, optional border, labels, value, status), so
  ''' nothing from an earlier drawing survives.
  ''' </summary>
  Private Sub RedrawBackBuffer()
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then

        Dim rectDraw As RectangleF
        Dim sngMaxLabelX As Single
        Dim sizeLabelText1 As SizeF
        Dim sizeLabelText2 As SizeF

        Using g As Graphics = Graphics.FromImage(m_bmpBackBuffer)
          g.Clear(Me.BackColor)

          Dim sngOffset As Single

          If m_blnBorder Then
            Using penBorder As New Pen(System.Drawing.Color.Black)
              ' Width and height are reduced by 1 because DrawRectangle covers one pixel beyond
              ' them, which would push the right and bottom edges outside the bitmap.
              g.DrawRectangle(penBorder, New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1))
            End Using
            ' With a border, every row is inset by 1 pixel; without one, the offset keeps its
            ' default of 0.
            sngOffset = 1
          End If

          sizeLabelText1 = g.MeasureString("Height:", Me.Font)
          sizeLabelText2 = g.MeasureString("Status:", Me.Font)
          ' The label column is as wide as the wider of the two labels, so both values start at
          ' the same x.
          sngMaxLabelX = sizeLabelText1.Width
          If sizeLabelText2.Width > sngMaxLabelX Then
            sngMaxLabelX = sizeLabelText2.Width
          End If

          Using sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.LineAlignment = StringAlignment.Center

            Using fore As New SolidBrush(Color.Black)

              ' Each row gets half the inner height. For a 200x40 control with a border, rows are
              ' (40-2)/2 = 19 high, the top one starting at y=1 and the bottom one at y=20.
              rectDraw = New RectangleF(sngOffset, sngOffset, sngMaxLabelX, (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString("Height:", Me.Font, fore, rectDraw, sf)

              rectDraw = New RectangleF(sngOffset, ((ClientSize.Height - (sngOffset * 2)) / 2) + sngOffset, sngMaxLabelX, (ClientSize.Height - (sngOffset * 2)) / 2)
              g.DrawString("Status:", Me.Font, fore, rectDraw, sf)

            End Using

            ' Three cases for the value: no manager or an invalid height shows a black dash, an
            ' uncalibrated height shows red Uncal, and anything else shows the height in metres.
            If m_dmDevices Is Nothing OrElse Not m_dmDevices.HeightValid Then
              Using fore As New SolidBrush(Color.Black)
                ' The value column starts after the label width, the separator and the offset. If
                ' Height: measures 48, it starts at x=55 and is 200-48-6-2 = 144 wide on a
                ' 200-pixel control.
                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                g.DrawString("-", Me.Font, fore, rectDraw, sf)
              End Using

            ElseIf Not m_dmDevices.HeightCalibrated Then

              Using fore As New SolidBrush(Color.Red)
                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                g.DrawString("Uncal", Me.Font, fore, rectDraw, sf)
              End Using

            Else

              Using fore As New SolidBrush(Color.Black)

                rectDraw = New RectangleF(sngMaxLabelX + SEPARATOR_SIZE + sngOffset, sngOffset, ClientSize.Width - sngMaxLabelX - SEPARATOR_SIZE - (sngOffset * 2), (ClientSize.Height - (sngOffset * 2)) / 2)
                ' The 0.00 format rounds to two places, so 1.236 is shown as 1.24m.
                g.DrawString(m_dmDevices.Height.ToString("0.00") & "m", Me.Font, fore, rectDraw, sf)

              End Using

            End If

            ' The status row depends only on whether the manager has an analog device, not on the
            ' height checks above.
            If m_dmDevices Is Nothing OrElse m_dmDevices.AnalogDevice Is Nothing Then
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

        ' Queues a paint, so OnPaint copies the buffer just drawn.
        Invalidate()

      End If
    End SyncLock
  End Sub

End Class
