<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTagDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.flpItems = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'flpItems
        '
        Me.flpItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpItems.Location = New System.Drawing.Point(0, 0)
        Me.flpItems.Name = "flpItems"
        Me.flpItems.Size = New System.Drawing.Size(664, 150)
        Me.flpItems.TabIndex = 1
        '
        'ucTagDisplay
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.flpItems)
        Me.Name = "ucTagDisplay"
        Me.Size = New System.Drawing.Size(664, 150)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents flpItems As System.Windows.Forms.FlowLayoutPanel

End Class
