''' <summary>
''' Draws the barcodes reported by a BarcodeReader and reports where the user clicks, both in
''' coordinates normalised to -1..1 across the control. Each Capture event from the reader replaces
''' the stored barcode list, the centre barcode and a centre point, then invalidates. OnPaint
''' renders that state through DrawControl into a temporary bitmap. The capture handler and
''' DrawControl share the state under SyncLock on the control. Clicks are converted and raised as
''' BarcodePositioningClick without touching the stored data.
''' </summary>
Public Class ucBarcodePositioning

    ''' <summary>
    ''' WithEvents makes the Handles clause on m_brReader_Capture follow whichever reader is
    ''' assigned through Reader, and assigning Nothing detaches it.
    ''' </summary>
    Private WithEvents m_brReader As BarcodeReader = Nothing

    Public Event BarcodePositioningClick(ByVal sender As Object, ByVal e As BarcodePositioningClickEventArgs)

#Region " BarcodePositioningClickEventArgs "

    ''' <summary>
    ''' Carries the click position in the normalised -1 to 1 range, not in pixels.
    ''' </summary>
    Public Class BarcodePositioningClickEventArgs
        Inherits System.EventArgs

        Private m_sngCenterX As Single
        Private m_sngCenterY As Single

        Public ReadOnly Property CenterX() As Single
            Get
                Return m_sngCenterX
            End Get
        End Property

        Public ReadOnly Property CenterY() As Single
            Get
                Return m_sngCenterY
            End Get
        End Property

        Friend Sub New(ByVal sngCenterX As Single, ByVal sngCenterY As Single)
            MyBase.New()

            m_sngCenterX = sngCenterX
            m_sngCenterY = sngCenterY
        End Sub

    End Class

#End Region

    Private m_lstBarcodes As New System.Collections.Generic.List(Of BarcodeData)
    ''' <summary>
    ''' Compared by reference in DrawControl to decide which barcode is drawn green.
    ''' </summary>
    Private m_bdCenter As BarcodeData
    ''' <summary>
    ''' This centre point, in normalised coordinates, is drawn as the blue circle and is where every
    ''' line to a barcode starts.
    ''' </summary>
    Private m_sngCenterX As Single
    Private m_sngCenterY As Single

    Public Property Reader() As BarcodeReader
        Get
            Return m_brReader
        End Get
        Set(ByVal value As BarcodeReader)
            m_brReader = value
        End Set
    End Property

    ''' <summary>
    ''' UserPaint with AllPaintingInWmPaint routes all drawing through OnPaint, and ResizeRedraw
    ''' repaints the whole control on each resize.
    ''' </summary>
    Private Sub ucBarcodePositioning_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Turn on manual painting
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Private Sub ucBarcodePositioning_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Maps a pixel to -1..1. On a 200-pixel-wide control, x 0 gives -1, x 100 gives 0 and x
        ' 150 gives 0.5.
        Dim sngRelativeX As Single = (CSng(e.X) / Me.ClientSize.Width * 2.0F) - 1.0F
        Dim sngRelativeY As Single = (CSng(e.Y) / Me.ClientSize.Height * 2.0F) - 1.0F
        RaiseEvent BarcodePositioningClick(Me, New BarcodePositioningClickEventArgs(sngRelativeX, sngRelativeY))
    End Sub

    ''' <summary>
    ''' A fresh bitmap compatible with the screen Graphics is built on every paint, filled entirely
    ''' by DrawControl, then copied in one call.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Use double-buffering
        Using bBackBuffer As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height, e.Graphics)

            Using gCanvas As Graphics = Graphics.FromImage(bBackBuffer)

                DrawControl(gCanvas)

                gCanvas.Flush()

            End Using

            e.Graphics.DrawImageUnscaled(bBackBuffer, 0, 0)

        End Using
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Let's disable background painting and handling it all in the OnPaint call
    End Sub

    Private Sub m_brReader_Capture(ByVal sender As Object, ByVal e As CaptureEventArgs) Handles m_brReader.Capture

        SyncLock Me
            ' The list is replaced rather than merged, so barcodes missing from the latest capture
            ' disappear from the display.
            m_lstBarcodes.Clear()
            m_lstBarcodes.AddRange(e.Barcodes)

            m_bdCenter = e.CenterBarcode
            m_sngCenterX = e.CenterX
            m_sngCenterY = e.CenterY

            ' Invalidate only queues a repaint; the drawing happens later on the UI thread, when
            ' DrawControl takes this same lock.
            Me.Invalidate()
        End SyncLock
    End Sub

    Private Sub DrawControl(ByVal gCanvas As Graphics)

        ' Done outside the lock because it touches only the temporary bitmap, not shared state.
        gCanvas.Clear(Color.Black)

        SyncLock Me

            ' This is the inverse of the click mapping, so -1 lands at pixel 0, 0 at the middle
            ' and 1 at the full width. For example, 0.5 on a width of 200 gives (0.25 + 0.5) * 200
            ' = 150, and the implicit conversion rounds the Double to Integer.
            Dim intCenterX As Integer = (m_sngCenterX / 2.0F + 0.5) * Me.ClientSize.Width
            Dim intCenterY As Integer = (m_sngCenterY / 2.0F + 0.5) * Me.ClientSize.Height

            For intIndex As Integer = 0 To m_lstBarcodes.Count - 1

                Dim bdBarcode As BarcodeData = m_lstBarcodes.Item(intIndex)

                Dim intX As Integer = (bdBarcode.Center.X / 2.0F + 0.5) * Me.ClientSize.Width
                Dim intY As Integer = (bdBarcode.Center.Y / 2.0F + 0.5) * Me.ClientSize.Height

                Dim intPointIndex As Integer
                Dim intPointX1 As Integer
                Dim intPointY1 As Integer
                Dim intPointX2 As Integer
                Dim intPointY2 As Integer

                ' This is a reference comparison, so only the very object stored as m_bdCenter is
                ' drawn green; any other barcode, even one with the same text, is red.
                If bdBarcode Is m_bdCenter Then

                    gCanvas.DrawLine(Pens.LimeGreen, intCenterX, intCenterY, intX, intY)

                    gCanvas.DrawEllipse(Pens.LimeGreen, intX - 3, intY - 3, 6, 6)

                    ' The label starts 6 pixels right of the barcode centre and is vertically
                    ' centred on it.
                    gCanvas.DrawString(bdBarcode.Barcode, Me.Font, Brushes.LimeGreen, intX + 6, intY - Me.Font.Height / 2)

                    ' Draws the outline as a closed polygon: the Mod wraps the last point back to
                    ' the first, so four corners give four edges.
                    For intPointIndex = 0 To bdBarcode.Points.Length - 1

                        intPointX1 = (bdBarcode.Points(intPointIndex).X / 2.0F + 0.5) * Me.ClientSize.Width
                        intPointY1 = (bdBarcode.Points(intPointIndex).Y / 2.0F + 0.5) * Me.ClientSize.Height

                        intPointX2 = (bdBarcode.Points((intPointIndex + 1) Mod bdBarcode.Points.Length).X / 2.0F + 0.5) * Me.ClientSize.Width
                        intPointY2 = (bdBarcode.Points((intPointIndex + 1) Mod bdBarcode.Points.Length).Y / 2.0F + 0.5) * Me.ClientSize.Height

                        gCanvas.DrawLine(Pens.LimeGreen, intPointX1, intPointY1, intPointX2, intPointY2)
                    Next

                Else

                    gCanvas.DrawLine(Pens.Red, intCenterX, intCenterY, intX, intY)

                    gCanvas.DrawEllipse(Pens.Red, intX - 3, intY - 3, 6, 6)

                    gCanvas.DrawString(bdBarcode.Barcode, Me.Font, Brushes.Red, intX + 6, intY - Me.Font.Height / 2)

                    For intPointIndex = 0 To bdBarcode.Points.Length - 1

                        intPointX1 = (bdBarcode.Points(intPointIndex).X / 2.0F + 0.5) * Me.ClientSize.Width
                        intPointY1 = (bdBarcode.Points(intPointIndex).Y / 2.0F + 0.5) * Me.ClientSize.Height

                        intPointX2 = (bdBarcode.Points((intPointIndex + 1) Mod bdBarcode.Points.Length).X / 2.0F + 0.5) * Me.ClientSize.Width
                        intPointY2 = (bdBarcode.Points((intPointIndex + 1) Mod bdBarcode.Points.Length).Y / 2.0F + 0.5) * Me.ClientSize.Height

                        gCanvas.DrawLine(Pens.Red, intPointX1, intPointY1, intPointX2, intPointY2)
                    Next
                End If
            Next

            ' Drawn last so the centre marker stays on top of all the lines.
            gCanvas.DrawEllipse(Pens.Blue, intCenterX - 3, intCenterY - 3, 6, 6)
        End SyncLock

    End Sub

End Class
