' Shows the most recent log lines by drawing them into an off-screen bitmap that is copied to the
' screen on paint. Log appends a line, trims the list to what fits, redraws the bitmap and
' invalidates. OnResize recreates the bitmap at the new size and redraws it. The line list and the
' bitmap are shared state, guarded by SyncLock on the control, so painting never sees a
' half-rebuilt buffer.
Partial Public Class LogDisplay

    ''' <summary>
    ''' Holds at most as many lines as fit the client height at the last Log, so older lines are
    ''' dropped and growing the control later does not bring them back.
    ''' </summary>
    Private m_lstLogLineBuffer As New System.Collections.Generic.List(Of String)
    Private m_bBackBuffer As Bitmap

    Public Sub New()
        ' Call parent constructor
        MyBase.New()

        InitializeComponent()

        ' Create buffered graphics, unless setting the size in InitializeComponent already did
        If m_bBackBuffer Is Nothing Then m_bBackBuffer = New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height, Imaging.PixelFormat.Format32bppArgb)

    End Sub

    Protected Overrides Sub OnResize(e As System.EventArgs)
        MyBase.OnResize(e)

        SyncLock Me
            If Not m_bBackBuffer Is Nothing Then
                m_bBackBuffer.Dispose()
                m_bBackBuffer = Nothing
            End If
            ' A Bitmap cannot have a zero width or height, so an empty client area has no buffer.
            If Me.ClientRectangle.Width > 0 AndAlso Me.ClientRectangle.Height > 0 Then m_bBackBuffer = New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height, Imaging.PixelFormat.Format32bppArgb)
        End SyncLock

        ' The recreated bitmap starts blank and OnPaint only copies it, so it must be redrawn here
        ' before the repaint.
        UpdateBackBuffer()

        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        SyncLock Me
            If Not m_bBackBuffer Is Nothing Then
                e.Graphics.DrawImageUnscaled(m_bBackBuffer, 0, 0)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Skipping the background erase avoids flicker, because OnPaint copies a bitmap already filled
    ''' with BackColor over the whole client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
        ' this does no painting
    End Sub

    Public Sub Log(ByVal strLine As String)

        AddLogItem(strLine)
        UpdateBackBuffer()
        Me.Invalidate()

    End Sub

    Private Sub AddLogItem(ByVal strLine As String)
        ' This is the number of lines that fit: a height of 100 with Font.Height 13 gives
        ' Int(7.69) = 7. A height below one line gives 0, which empties the list right after the
        ' Add.
        Dim intDisplayLines As Integer = Int(CSng(Me.ClientRectangle.Height) / Me.Font.Height)

        ' The same lock as UpdateBackBuffer, so the list never shrinks while it is drawn.
        SyncLock Me

            m_lstLogLineBuffer.Add(strLine)

            If m_lstLogLineBuffer.Count > intDisplayLines Then
                m_lstLogLineBuffer.RemoveRange(0, m_lstLogLineBuffer.Count - intDisplayLines)
            End If

        End SyncLock
    End Sub

    Private Sub UpdateBackBuffer()

        ' Update the back buffer

        Dim intDisplayLines As Integer = Int(CSng(Me.ClientRectangle.Height) / Me.Font.Height)

        SyncLock Me

            If Not m_bBackBuffer Is Nothing Then

                Using gTarget As Graphics = Graphics.FromImage(m_bBackBuffer)
                    Using brForeBrush As New SolidBrush(Me.ForeColor)

                        gTarget.Clear(Me.BackColor)

                        Dim intLineIndex As Integer = 0

                        ' Draws only the last intDisplayLines entries, oldest first from the top.
                        ' For example, with 3 lines and room for 7, it draws indices 0 to 2 in
                        ' rows 0 to 2.
                        For intIndex As Integer = Math.Max(0, m_lstLogLineBuffer.Count - intDisplayLines) To m_lstLogLineBuffer.Count - 1

                            ' Each row sits one Font.Height below the previous one, starting at y
                            ' 0.
                            gTarget.DrawString(m_lstLogLineBuffer(intIndex), Me.Font, brForeBrush, New PointF(0, Me.Font.Height * intLineIndex))

                            intLineIndex += 1
                        Next
                    End Using
                End Using
            End If

        End SyncLock

    End Sub

End Class
