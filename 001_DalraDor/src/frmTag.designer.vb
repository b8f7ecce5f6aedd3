<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTag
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTag))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butKeyE = New System.Windows.Forms.Button()
        Me.butKey0 = New System.Windows.Forms.Button()
        Me.butKeyDel = New System.Windows.Forms.Button()
        Me.butOk = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butKeyD = New System.Windows.Forms.Button()
        Me.butKeyF = New System.Windows.Forms.Button()
        Me.butKeyC = New System.Windows.Forms.Button()
        Me.butKey9 = New System.Windows.Forms.Button()
        Me.butKey8 = New System.Windows.Forms.Button()
        Me.butKey7 = New System.Windows.Forms.Button()
        Me.butKeyB = New System.Windows.Forms.Button()
        Me.butKey6 = New System.Windows.Forms.Button()
        Me.butKey5 = New System.Windows.Forms.Button()
        Me.butKey4 = New System.Windows.Forms.Button()
        Me.butKeyA = New System.Windows.Forms.Button()
        Me.butKey3 = New System.Windows.Forms.Button()
        Me.butKey2 = New System.Windows.Forms.Button()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.butKey1 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyE, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey0, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyDel, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.butOk, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyD, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyF, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyC, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey9, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey8, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey7, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyB, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey6, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey5, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.butKeyA, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey3, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtValue, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butKey1, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(540, 440)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'butKeyE
        '
        Me.butKeyE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyE.Location = New System.Drawing.Point(270, 278)
        Me.butKeyE.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyE.Name = "butKeyE"
        Me.butKeyE.Size = New System.Drawing.Size(135, 81)
        Me.butKeyE.TabIndex = 15
        Me.butKeyE.Text = "E"
        Me.butKeyE.UseVisualStyleBackColor = True
        '
        'butKey0
        '
        Me.butKey0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey0.Location = New System.Drawing.Point(0, 278)
        Me.butKey0.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey0.Name = "butKey0"
        Me.butKey0.Size = New System.Drawing.Size(135, 81)
        Me.butKey0.TabIndex = 13
        Me.butKey0.Text = "0"
        Me.butKey0.UseVisualStyleBackColor = True
        '
        'butKeyDel
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.butKeyDel, 2)
        Me.butKeyDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyDel.Location = New System.Drawing.Point(0, 359)
        Me.butKeyDel.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyDel.Name = "butKeyDel"
        Me.butKeyDel.Size = New System.Drawing.Size(270, 81)
        Me.butKeyDel.TabIndex = 17
        Me.butKeyDel.Text = "Del"
        Me.butKeyDel.UseVisualStyleBackColor = True
        '
        'butOk
        '
        Me.butOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butOk.Enabled = False
        Me.butOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butOk.Location = New System.Drawing.Point(270, 359)
        Me.butOk.Margin = New System.Windows.Forms.Padding(0)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(135, 81)
        Me.butOk.TabIndex = 18
        Me.butOk.Text = "OK"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butCancel.Location = New System.Drawing.Point(405, 359)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(135, 81)
        Me.butCancel.TabIndex = 19
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butKeyD
        '
        Me.butKeyD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyD.Location = New System.Drawing.Point(405, 278)
        Me.butKeyD.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyD.Name = "butKeyD"
        Me.butKeyD.Size = New System.Drawing.Size(135, 81)
        Me.butKeyD.TabIndex = 16
        Me.butKeyD.Text = "D"
        Me.butKeyD.UseVisualStyleBackColor = True
        '
        'butKeyF
        '
        Me.butKeyF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyF.Location = New System.Drawing.Point(135, 278)
        Me.butKeyF.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyF.Name = "butKeyF"
        Me.butKeyF.Size = New System.Drawing.Size(135, 81)
        Me.butKeyF.TabIndex = 14
        Me.butKeyF.Text = "F"
        Me.butKeyF.UseVisualStyleBackColor = True
        '
        'butKeyC
        '
        Me.butKeyC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyC.Location = New System.Drawing.Point(405, 197)
        Me.butKeyC.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyC.Name = "butKeyC"
        Me.butKeyC.Size = New System.Drawing.Size(135, 81)
        Me.butKeyC.TabIndex = 12
        Me.butKeyC.Text = "C"
        Me.butKeyC.UseVisualStyleBackColor = True
        '
        'butKey9
        '
        Me.butKey9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey9.Location = New System.Drawing.Point(270, 197)
        Me.butKey9.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey9.Name = "butKey9"
        Me.butKey9.Size = New System.Drawing.Size(135, 81)
        Me.butKey9.TabIndex = 11
        Me.butKey9.Text = "9"
        Me.butKey9.UseVisualStyleBackColor = True
        '
        'butKey8
        '
        Me.butKey8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey8.Location = New System.Drawing.Point(135, 197)
        Me.butKey8.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey8.Name = "butKey8"
        Me.butKey8.Size = New System.Drawing.Size(135, 81)
        Me.butKey8.TabIndex = 10
        Me.butKey8.Text = "8"
        Me.butKey8.UseVisualStyleBackColor = True
        '
        'butKey7
        '
        Me.butKey7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey7.Location = New System.Drawing.Point(0, 197)
        Me.butKey7.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey7.Name = "butKey7"
        Me.butKey7.Size = New System.Drawing.Size(135, 81)
        Me.butKey7.TabIndex = 9
        Me.butKey7.Text = "7"
        Me.butKey7.UseVisualStyleBackColor = True
        '
        'butKeyB
        '
        Me.butKeyB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyB.Location = New System.Drawing.Point(405, 116)
        Me.butKeyB.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyB.Name = "butKeyB"
        Me.butKeyB.Size = New System.Drawing.Size(135, 81)
        Me.butKeyB.TabIndex = 8
        Me.butKeyB.Text = "B"
        Me.butKeyB.UseVisualStyleBackColor = True
        '
        'butKey6
        '
        Me.butKey6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey6.Location = New System.Drawing.Point(270, 116)
        Me.butKey6.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey6.Name = "butKey6"
        Me.butKey6.Size = New System.Drawing.Size(135, 81)
        Me.butKey6.TabIndex = 7
        Me.butKey6.Text = "6"
        Me.butKey6.UseVisualStyleBackColor = True
        '
        'butKey5
        '
        Me.butKey5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey5.Location = New System.Drawing.Point(135, 116)
        Me.butKey5.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey5.Name = "butKey5"
        Me.butKey5.Size = New System.Drawing.Size(135, 81)
        Me.butKey5.TabIndex = 6
        Me.butKey5.Text = "5"
        Me.butKey5.UseVisualStyleBackColor = True
        '
        'butKey4
        '
        Me.butKey4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey4.Location = New System.Drawing.Point(0, 116)
        Me.butKey4.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey4.Name = "butKey4"
        Me.butKey4.Size = New System.Drawing.Size(135, 81)
        Me.butKey4.TabIndex = 5
        Me.butKey4.Text = "4"
        Me.butKey4.UseVisualStyleBackColor = True
        '
        'butKeyA
        '
        Me.butKeyA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKeyA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKeyA.Location = New System.Drawing.Point(405, 35)
        Me.butKeyA.Margin = New System.Windows.Forms.Padding(0)
        Me.butKeyA.Name = "butKeyA"
        Me.butKeyA.Size = New System.Drawing.Size(135, 81)
        Me.butKeyA.TabIndex = 4
        Me.butKeyA.Text = "A"
        Me.butKeyA.UseVisualStyleBackColor = True
        '
        'butKey3
        '
        Me.butKey3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey3.Location = New System.Drawing.Point(270, 35)
        Me.butKey3.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey3.Name = "butKey3"
        Me.butKey3.Size = New System.Drawing.Size(135, 81)
        Me.butKey3.TabIndex = 3
        Me.butKey3.Text = "3"
        Me.butKey3.UseVisualStyleBackColor = True
        '
        'butKey2
        '
        Me.butKey2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey2.Location = New System.Drawing.Point(135, 35)
        Me.butKey2.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey2.Name = "butKey2"
        Me.butKey2.Size = New System.Drawing.Size(135, 81)
        Me.butKey2.TabIndex = 2
        Me.butKey2.Text = "2"
        Me.butKey2.UseVisualStyleBackColor = True
        '
        'txtValue
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtValue, 4)
        Me.txtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtValue.Location = New System.Drawing.Point(3, 3)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(534, 29)
        Me.txtValue.TabIndex = 0
        '
        'butKey1
        '
        Me.butKey1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butKey1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butKey1.Location = New System.Drawing.Point(0, 35)
        Me.butKey1.Margin = New System.Windows.Forms.Padding(0)
        Me.butKey1.Name = "butKey1"
        Me.butKey1.Size = New System.Drawing.Size(135, 81)
        Me.butKey1.TabIndex = 1
        Me.butKey1.Text = "1"
        Me.butKey1.UseVisualStyleBackColor = True
        '
        'frmTag
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(564, 464)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTag"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tag"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents txtValue As System.Windows.Forms.TextBox
    Private WithEvents butOk As System.Windows.Forms.Button
    Private WithEvents butKeyD As System.Windows.Forms.Button
    Private WithEvents butKeyDel As System.Windows.Forms.Button
    Private WithEvents butKeyF As System.Windows.Forms.Button
    Private WithEvents butKeyC As System.Windows.Forms.Button
    Private WithEvents butKey9 As System.Windows.Forms.Button
    Private WithEvents butKey8 As System.Windows.Forms.Button
    Private WithEvents butKey7 As System.Windows.Forms.Button
    Private WithEvents butKeyB As System.Windows.Forms.Button
    Private WithEvents butKey6 As System.Windows.Forms.Button
    Private WithEvents butKey5 As System.Windows.Forms.Button
    Private WithEvents butKey4 As System.Windows.Forms.Button
    Private WithEvents butKeyA As System.Windows.Forms.Button
    Private WithEvents butKey3 As System.Windows.Forms.Button
    Private WithEvents butKey2 As System.Windows.Forms.Button
    Private WithEvents butKey1 As System.Windows.Forms.Button
    Private WithEvents butCancel As System.Windows.Forms.Button
    Private WithEvents butKey0 As System.Windows.Forms.Button
    Private WithEvents butKeyE As System.Windows.Forms.Button
End Class
