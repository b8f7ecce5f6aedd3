''' <summary>
''' Shows a Value as a horizontal bar, filled in proportion to where the value lies between Minimum
''' and Maximum, with the value printed as text over it. Each property setter stores its value and
''' invalidates, so any change repaints. OnPaint renders DrawControl into a temporary bitmap and
''' copies it to the screen. The setters do not check Minimum, Maximum and Value against each other;
''' DrawControl clamps the bar instead.
''' </summary>
Public Class ucMeter
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These starting values match the DefaultValue attributes below, so the designer does not
    ''' write them out.
    ''' </summary>
    Private m_dblMinimum As Double = 0
    Private m_dblMaximum As Double = 10
    Private m_dblValue As Double = 0

    ''' <summary>
    ''' The format string passed to Double.ToString; "G" prints the general numeric form.
    ''' </summary>
    Private m_strTextFormat As String = "G"

    Private m_cBarColor As Color = Color.Blue

    <System.ComponentModel.DefaultValue(0.0)>
    Public Property Minimum() As Double
        Get
            Return m_dblMinimum
        End Get
        Set(ByVal Value As Double)
            m_dblMinimum = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(10.0)>
    Public Property Maximum() As Double
        Get
            Return m_dblMaximum
        End Get
        Set(ByVal Value As Double)
            m_dblMaximum = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0.0)>
    Public Property Value() As Double
        Get
            Return m_dblValue
        End Get
        Set(ByVal Value As Double)
            m_dblValue = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("G")>
    Public Property TextFormat() As String
        Get
            Return m_strTextFormat
        End Get
        Set(ByVal Value As String)
            m_strTextFormat = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute(GetType(System.Drawing.Color), "Blue")>
    Public Property BarColor() As Color
        Get
            Return m_cBarColor
        End Get
        Set(ByVal Value As Color)
            m_cBarColor = Value
            Me.Invalidate()
        End Set
    End Property

    Private Sub ucMeter_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Turn on manual painting
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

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

    Private Sub DrawControl(ByVal gCanvas As Graphics)

        ' The background is filled here because OnPaintBackground is suppressed.
        Using bBrush As New SolidBrush(Me.BackColor)
            gCanvas.FillRectangle(bBrush, Me.ClientRectangle)
        End Using

        ' A zero or negative range draws no bar, which also keeps the division below from using a
        ' zero divisor.
        If m_dblMaximum - m_dblMinimum > Double.Epsilon Then

            ' For example, Minimum 0, Maximum 10 and Value 2.5 give 0.25, so on a 200-pixel-wide
            ' control the bar is 50 pixels wide.
            Dim dblProgress As Double = (m_dblValue - m_dblMinimum) / (m_dblMaximum - m_dblMinimum)

            ' A value outside the range pins the bar at empty or full instead of drawing past the
            ' edges.
            dblProgress = Math.Min(Math.Max(dblProgress, 0), 1)

            Using tProgressBrush As New SolidBrush(m_cBarColor)

                gCanvas.FillRectangle(tProgressBrush, New Rectangle(0, 0, Me.ClientSize.Width * dblProgress, Me.ClientSize.Height))

            End Using

        End If

        Dim strText As String

        ' A format string that Double.ToString rejects throws a FormatException, and the empty
        ' Catch then skips only the text while keeping the bar already drawn.
        Try
            strText = m_dblValue.ToString(m_strTextFormat)

            Dim szText As SizeF = gCanvas.MeasureString(strText, Me.Font)

            Using br As New SolidBrush(Me.ForeColor)
                ' The text starts at the left edge and is centred vertically using its measured
                ' height.
                gCanvas.DrawString(strText, Me.Font, br, 0, (Me.ClientSize.Height - szText.Height) / 2)
            End Using
        Catch
        End Try

    End Sub

End Class
