<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ldLog = New DalraDor.LogDisplay()
        Me.SuspendLayout()
        '
        'ldLog
        '
        Me.ldLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ldLog.Name = "ldLog"
        Me.ldLog.TabIndex = 0
        '
        'frmLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 300)
        Me.Controls.Add(Me.ldLog)
        Me.Name = "frmLog"
        Me.Text = "Log"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ldLog As DalraDor.LogDisplay
End Class
