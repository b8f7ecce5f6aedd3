<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMovements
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
        Me.tlpSensors = New System.Windows.Forms.TableLayoutPanel()
        Me.ittSetDown = New DalraDor.ImageTapTarget()
        Me.tdTag = New DalraDor.TagDisplay()
        Me.ittPickUp = New DalraDor.ImageTapTarget()
        Me.ldLocation = New DalraDor.LocationDisplay()
        Me.hdHeight = New DalraDor.HeightDisplay()
        Me.lblCancel = New System.Windows.Forms.Label()
        Me.lblPickUpLocation = New System.Windows.Forms.Label()
        Me.lblSetDownLocation = New System.Windows.Forms.Label()
        Me.tlpSensors.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpSensors
        '
        Me.tlpSensors.ColumnCount = 3
        Me.tlpSensors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpSensors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpSensors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSensors.Controls.Add(Me.ittSetDown, 2, 2)
        Me.tlpSensors.Controls.Add(Me.tdTag, 2, 0)
        Me.tlpSensors.Controls.Add(Me.ittPickUp, 0, 2)
        Me.tlpSensors.Controls.Add(Me.ldLocation, 1, 0)
        Me.tlpSensors.Controls.Add(Me.hdHeight, 0, 0)
        Me.tlpSensors.Controls.Add(Me.lblCancel, 0, 3)
        Me.tlpSensors.Controls.Add(Me.lblPickUpLocation, 0, 1)
        Me.tlpSensors.Controls.Add(Me.lblSetDownLocation, 2, 1)
        Me.tlpSensors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSensors.Location = New System.Drawing.Point(0, 0)
        Me.tlpSensors.Name = "tlpSensors"
        Me.tlpSensors.RowCount = 4
        Me.tlpSensors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpSensors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpSensors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSensors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpSensors.Size = New System.Drawing.Size(1223, 698)
        Me.tlpSensors.TabIndex = 8
        '
        'ittSetDown
        '
        Me.ittSetDown.BackColor = System.Drawing.SystemColors.Control
        Me.ittSetDown.DisabledColor = System.Drawing.SystemColors.ControlDark
        Me.ittSetDown.DisabledFade = 0.7!
        Me.ittSetDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ittSetDown.Image = My.Resources.Resources.SetDown
        Me.ittSetDown.Location = New System.Drawing.Point(611, 161)
        Me.ittSetDown.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.ittSetDown.Name = "ittSetDown"
        Me.ittSetDown.Size = New System.Drawing.Size(612, 436)
        Me.ittSetDown.TabIndex = 10
        Me.ittSetDown.Tappable = False
        Me.ittSetDown.Text = "ImageTapTarget1"
        '
        'tdTag
        '
        Me.tdTag.BackColor = System.Drawing.SystemColors.Control
        Me.tdTag.Border = False
        Me.tdTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tdTag.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.tdTag.Location = New System.Drawing.Point(611, 0)
        Me.tdTag.Margin = New System.Windows.Forms.Padding(1, 0, 0, 1)
        Me.tdTag.Name = "tdTag"
        Me.tdTag.Size = New System.Drawing.Size(612, 79)
        Me.tdTag.TabIndex = 9
        Me.tdTag.Text = "TagDisplay1"
        '
        'ittPickUp
        '
        Me.ittPickUp.BackColor = System.Drawing.SystemColors.Control
        Me.tlpSensors.SetColumnSpan(Me.ittPickUp, 2)
        Me.ittPickUp.DisabledColor = System.Drawing.SystemColors.ControlDark
        Me.ittPickUp.DisabledFade = 0.7!
        Me.ittPickUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ittPickUp.Image = My.Resources.Resources.PickUp
        Me.ittPickUp.Location = New System.Drawing.Point(0, 161)
        Me.ittPickUp.Margin = New System.Windows.Forms.Padding(0, 1, 1, 1)
        Me.ittPickUp.Name = "ittPickUp"
        Me.ittPickUp.Size = New System.Drawing.Size(609, 436)
        Me.ittPickUp.TabIndex = 9
        Me.ittPickUp.Tappable = False
        Me.ittPickUp.Text = "ImageTapTarget1"
        '
        'ldLocation
        '
        Me.ldLocation.BackColor = System.Drawing.SystemColors.Control
        Me.ldLocation.Border = False
        Me.ldLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ldLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.ldLocation.Location = New System.Drawing.Point(306, 0)
        Me.ldLocation.Margin = New System.Windows.Forms.Padding(1, 0, 1, 1)
        Me.ldLocation.Name = "ldLocation"
        Me.ldLocation.Size = New System.Drawing.Size(303, 79)
        Me.ldLocation.TabIndex = 9
        Me.ldLocation.Text = "LocationDisplay1"
        '
        'hdHeight
        '
        Me.hdHeight.BackColor = System.Drawing.SystemColors.Control
        Me.hdHeight.Border = False
        Me.hdHeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hdHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.hdHeight.Location = New System.Drawing.Point(0, 0)
        Me.hdHeight.Margin = New System.Windows.Forms.Padding(0, 0, 1, 1)
        Me.hdHeight.Name = "hdHeight"
        Me.hdHeight.Size = New System.Drawing.Size(304, 79)
        Me.hdHeight.TabIndex = 9
        Me.hdHeight.Text = "ForkHeightDisplay1"
        '
        'lblCancel
        '
        Me.lblCancel.AutoSize = True
        Me.lblCancel.BackColor = System.Drawing.SystemColors.Control
        Me.tlpSensors.SetColumnSpan(Me.lblCancel, 3)
        Me.lblCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancel.ForeColor = System.Drawing.Color.Red
        Me.lblCancel.Location = New System.Drawing.Point(0, 599)
        Me.lblCancel.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.lblCancel.Name = "lblCancel"
        Me.lblCancel.Size = New System.Drawing.Size(1223, 99)
        Me.lblCancel.TabIndex = 11
        Me.lblCancel.Text = "Cancel Movement"
        Me.lblCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPickUpLocation
        '
        Me.lblPickUpLocation.BackColor = System.Drawing.SystemColors.Control
        Me.tlpSensors.SetColumnSpan(Me.lblPickUpLocation, 2)
        Me.lblPickUpLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPickUpLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 51.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPickUpLocation.Location = New System.Drawing.Point(0, 81)
        Me.lblPickUpLocation.Margin = New System.Windows.Forms.Padding(0, 1, 1, 1)
        Me.lblPickUpLocation.Name = "lblPickUpLocation"
        Me.lblPickUpLocation.Size = New System.Drawing.Size(609, 78)
        Me.lblPickUpLocation.TabIndex = 12
        Me.lblPickUpLocation.Text = "-"
        Me.lblPickUpLocation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSetDownLocation
        '
        Me.lblSetDownLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblSetDownLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSetDownLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 51.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetDownLocation.Location = New System.Drawing.Point(611, 81)
        Me.lblSetDownLocation.Margin = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.lblSetDownLocation.Name = "lblSetDownLocation"
        Me.lblSetDownLocation.Size = New System.Drawing.Size(612, 78)
        Me.lblSetDownLocation.TabIndex = 13
        Me.lblSetDownLocation.Text = "-"
        Me.lblSetDownLocation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMovements
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1223, 698)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpSensors)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMovements"
        Me.Text = "Record Movements"
        Me.tlpSensors.ResumeLayout(False)
        Me.tlpSensors.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpSensors As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents hdHeight As HeightDisplay
    Friend WithEvents ldLocation As LocationDisplay
    Friend WithEvents tdTag As TagDisplay
    Friend WithEvents ittPickUp As ImageTapTarget
    Friend WithEvents ittSetDown As ImageTapTarget
    Friend WithEvents lblCancel As System.Windows.Forms.Label
    Friend WithEvents lblPickUpLocation As System.Windows.Forms.Label
    Friend WithEvents lblSetDownLocation As System.Windows.Forms.Label
End Class
