Partial Public Class LogDisplay
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Call parent destructor
        MyBase.Dispose(disposing)

        If disposing Then
            SyncLock Me
                If m_bBackBuffer IsNot Nothing Then m_bBackBuffer.Dispose()
                m_bBackBuffer = Nothing
            End SyncLock
        End If
    End Sub

    Private Sub InitializeComponent()

        Me.SuspendLayout()

        Me.BackColor = Drawing.SystemColors.Window
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Name = "LogDisplay"
        Me.Size = New System.Drawing.Size(146, 146)

        Me.ResumeLayout(False)

    End Sub

End Class
