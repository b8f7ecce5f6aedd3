<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarcodeReaderEmulator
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.timTimer = New System.Windows.Forms.Timer(Me.components)
    Me.lblBarcodeLabel = New System.Windows.Forms.Label()
    Me.cbVisible = New System.Windows.Forms.CheckBox()
    Me.txtBarcode = New System.Windows.Forms.TextBox()
    Me.SuspendLayout()
    '
    'timTimer
    '
    Me.timTimer.Enabled = True
    Me.timTimer.Interval = 200
    '
    'lblBarcodeLabel
    '
    Me.lblBarcodeLabel.AutoSize = True
    Me.lblBarcodeLabel.Location = New System.Drawing.Point(12, 15)
    Me.lblBarcodeLabel.Name = "lblBarcodeLabel"
    Me.lblBarcodeLabel.Size = New System.Drawing.Size(50, 13)
    Me.lblBarcodeLabel.TabIndex = 0
    Me.lblBarcodeLabel.Text = "Barcode:"
    '
    'cbVisible
    '
    Me.cbVisible.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cbVisible.AutoSize = True
    Me.cbVisible.Location = New System.Drawing.Point(12, 37)
    Me.cbVisible.Name = "cbVisible"
    Me.cbVisible.Size = New System.Drawing.Size(56, 17)
    Me.cbVisible.TabIndex = 6
    Me.cbVisible.Text = "Visible"
    Me.cbVisible.UseVisualStyleBackColor = True
    '
    'txtBarcode
    '
    Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtBarcode.Location = New System.Drawing.Point(68, 12)
    Me.txtBarcode.Name = "txtBarcode"
    Me.txtBarcode.Size = New System.Drawing.Size(119, 20)
    Me.txtBarcode.TabIndex = 7
    '
    'frmBarcodeReaderEmulator
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(199, 66)
    Me.ControlBox = False
    Me.Controls.Add(Me.txtBarcode)
    Me.Controls.Add(Me.cbVisible)
    Me.Controls.Add(Me.lblBarcodeLabel)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmBarcodeReaderEmulator"
    Me.Text = "Barcode Reader Emulator"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents timTimer As System.Windows.Forms.Timer
  Friend WithEvents lblBarcodeLabel As System.Windows.Forms.Label
  Friend WithEvents cbVisible As System.Windows.Forms.CheckBox
  Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
End Class
