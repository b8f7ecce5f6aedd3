<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlContainer = New System.Windows.Forms.Panel()
        Me.msMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettingsConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettingsHeightCal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettingsBarcodeCal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettingsRfidCal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettingsExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.msMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlContainer
        '
        Me.pnlContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainer.Location = New System.Drawing.Point(0, 24)
        Me.pnlContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlContainer.Name = "pnlContainer"
        Me.pnlContainer.Size = New System.Drawing.Size(775, 540)
        Me.pnlContainer.TabIndex = 0
        '
        'msMenu
        '
        Me.msMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettings})
        Me.msMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMenu.Name = "msMenu"
        Me.msMenu.Size = New System.Drawing.Size(775, 24)
        Me.msMenu.TabIndex = 8
        Me.msMenu.Text = "MenuStrip1"
        '
        'mnuSettings
        '
        Me.mnuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettingsConfig, Me.mnuSettingsHeightCal, Me.mnuSettingsBarcodeCal, Me.mnuSettingsRfidCal, Me.mnuSettingsExit})
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(61, 20)
        Me.mnuSettings.Text = "&Settings"
        '
        'mnuSettingsConfig
        '
        Me.mnuSettingsConfig.Name = "mnuSettingsConfig"
        Me.mnuSettingsConfig.Size = New System.Drawing.Size(187, 22)
        Me.mnuSettingsConfig.Text = "&Configuration..."
        '
        'mnuSettingsHeightCal
        '
        Me.mnuSettingsHeightCal.Name = "mnuSettingsHeightCal"
        Me.mnuSettingsHeightCal.Size = New System.Drawing.Size(187, 22)
        Me.mnuSettingsHeightCal.Text = "&Height Calibration..."
        '
        'mnuSettingsBarcodeCal
        '
        Me.mnuSettingsBarcodeCal.Name = "mnuSettingsBarcodeCal"
        Me.mnuSettingsBarcodeCal.Size = New System.Drawing.Size(187, 22)
        Me.mnuSettingsBarcodeCal.Text = "&Barcode Calibration..."
        '
        'mnuSettingsRfidCal
        '
        Me.mnuSettingsRfidCal.Name = "mnuSettingsRfidCal"
        Me.mnuSettingsRfidCal.Size = New System.Drawing.Size(187, 22)
        Me.mnuSettingsRfidCal.Text = "&RFiD Calibration..."
        '
        'mnuSettingsExit
        '
        Me.mnuSettingsExit.Name = "mnuSettingsExit"
        Me.mnuSettingsExit.Size = New System.Drawing.Size(187, 22)
        Me.mnuSettingsExit.Text = "E&xit"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(775, 564)
        Me.Controls.Add(Me.pnlContainer)
        Me.Controls.Add(Me.msMenu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sample Tracking"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.msMenu.ResumeLayout(False)
        Me.msMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnlContainer As System.Windows.Forms.Panel
    Friend WithEvents msMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettingsConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettingsHeightCal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettingsBarcodeCal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettingsRfidCal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettingsExit As System.Windows.Forms.ToolStripMenuItem
End Class
