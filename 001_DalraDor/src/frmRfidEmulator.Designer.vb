<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRfidEmulator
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
        Me.lblTagLabel = New System.Windows.Forms.Label()
        Me.txtTagID = New System.Windows.Forms.TextBox()
        Me.butSend = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblTagLabel
        '
        Me.lblTagLabel.AutoSize = True
        Me.lblTagLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblTagLabel.Name = "lblTagLabel"
        Me.lblTagLabel.Size = New System.Drawing.Size(43, 13)
        Me.lblTagLabel.TabIndex = 0
        Me.lblTagLabel.Text = "Tag ID:"
        '
        'txtTagID
        '
        Me.txtTagID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTagID.Location = New System.Drawing.Point(61, 12)
        Me.txtTagID.Name = "txtTagID"
        Me.txtTagID.Size = New System.Drawing.Size(200, 20)
        Me.txtTagID.TabIndex = 1
        '
        'butSend
        '
        Me.butSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSend.Location = New System.Drawing.Point(267, 10)
        Me.butSend.Name = "butSend"
        Me.butSend.Size = New System.Drawing.Size(75, 23)
        Me.butSend.TabIndex = 2
        Me.butSend.Text = "Set Tag"
        Me.butSend.UseVisualStyleBackColor = True
        '
        'frmRfidEmulator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 44)
        Me.ControlBox = False
        Me.Controls.Add(Me.butSend)
        Me.Controls.Add(Me.txtTagID)
        Me.Controls.Add(Me.lblTagLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRfidEmulator"
        Me.Text = "RFiD Reader Emulator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTagLabel As System.Windows.Forms.Label
    Friend WithEvents txtTagID As System.Windows.Forms.TextBox
    Friend WithEvents butSend As System.Windows.Forms.Button
End Class
