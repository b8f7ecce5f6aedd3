<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHeightCal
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
        Dim CompletionListItem1 As DalraDor.CompletionListItem = New DalraDor.CompletionListItem()
        Dim CompletionListItem2 As DalraDor.CompletionListItem = New DalraDor.CompletionListItem()
        Dim CompletionListItem3 As DalraDor.CompletionListItem = New DalraDor.CompletionListItem()
        Dim CompletionListItem4 As DalraDor.CompletionListItem = New DalraDor.CompletionListItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHeightCal))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butNext = New System.Windows.Forms.Button()
        Me.butBack = New System.Windows.Forms.Button()
        Me.clList = New DalraDor.CompletionList()
        Me.wWizard = New DalraDor.Wizard()
        Me.wpTop = New DalraDor.WizardPage()
        Me.mMeterHigh = New DalraDor.ucMeter()
        Me.txtHighPoint = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.wpIntro = New DalraDor.WizardPage()
        Me.lblIntro = New System.Windows.Forms.Label()
        Me.wpBottom = New DalraDor.WizardPage()
        Me.mMeterLow = New DalraDor.ucMeter()
        Me.txtLowPoint = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.wpError = New DalraDor.WizardPage()
        Me.lblError = New System.Windows.Forms.Label()
        Me.wpFinish = New DalraDor.WizardPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.wWizard.SuspendLayout()
        Me.wpTop.SuspendLayout()
        Me.wpIntro.SuspendLayout()
        Me.wpBottom.SuspendLayout()
        Me.wpError.SuspendLayout()
        Me.wpFinish.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(613, 433)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(102, 30)
        Me.butCancel.TabIndex = 0
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butNext
        '
        Me.butNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butNext.Location = New System.Drawing.Point(505, 433)
        Me.butNext.Name = "butNext"
        Me.butNext.Size = New System.Drawing.Size(102, 30)
        Me.butNext.TabIndex = 1
        Me.butNext.Text = "&Next >"
        Me.butNext.UseVisualStyleBackColor = True
        '
        'butBack
        '
        Me.butBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butBack.Enabled = False
        Me.butBack.Location = New System.Drawing.Point(397, 433)
        Me.butBack.Name = "butBack"
        Me.butBack.Size = New System.Drawing.Size(102, 30)
        Me.butBack.TabIndex = 2
        Me.butBack.Text = "< &Back"
        Me.butBack.UseVisualStyleBackColor = True
        '
        'clList
        '
        Me.clList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.clList.BackColor = System.Drawing.Color.White
        CompletionListItem1.Owner = Me.clList
        CompletionListItem1.State = DalraDor.CompletionListItemState.Current
        CompletionListItem1.Text = "Welcome"
        CompletionListItem2.Owner = Me.clList
        CompletionListItem2.State = DalraDor.CompletionListItemState.Incomplete
        CompletionListItem2.Text = "High Level"
        CompletionListItem3.Owner = Me.clList
        CompletionListItem3.State = DalraDor.CompletionListItemState.Incomplete
        CompletionListItem3.Text = "Low Level"
        CompletionListItem4.Owner = Me.clList
        CompletionListItem4.State = DalraDor.CompletionListItemState.Incomplete
        CompletionListItem4.Text = "Complete"
        Me.clList.Items.AddRange(New DalraDor.CompletionListItem() {CompletionListItem1, CompletionListItem2, CompletionListItem3, CompletionListItem4})
        Me.clList.Location = New System.Drawing.Point(13, 12)
        Me.clList.Name = "clList"
        Me.clList.Size = New System.Drawing.Size(175, 415)
        Me.clList.TabIndex = 4
        Me.clList.Text = "CompletionList1"
        '
        'wWizard
        '
        Me.wWizard.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wWizard.Controls.Add(Me.wpTop)
        Me.wWizard.Controls.Add(Me.wpIntro)
        Me.wWizard.Controls.Add(Me.wpBottom)
        Me.wWizard.Controls.Add(Me.wpError)
        Me.wWizard.Controls.Add(Me.wpFinish)
        Me.wWizard.Location = New System.Drawing.Point(194, 12)
        Me.wWizard.Name = "wWizard"
        Me.wWizard.Pages.AddRange(New DalraDor.WizardPage() {Me.wpIntro, Me.wpTop, Me.wpBottom, Me.wpFinish, Me.wpError})
        Me.wWizard.SelectedPage = Me.wpTop
        Me.wWizard.Size = New System.Drawing.Size(521, 415)
        Me.wWizard.TabIndex = 3
        '
        'wpTop
        '
        Me.wpTop.Controls.Add(Me.mMeterHigh)
        Me.wpTop.Controls.Add(Me.txtHighPoint)
        Me.wpTop.Controls.Add(Me.Label2)
        Me.wpTop.Controls.Add(Me.Label1)
        Me.wpTop.Location = New System.Drawing.Point(0, 0)
        Me.wpTop.Margin = New System.Windows.Forms.Padding(6)
        Me.wpTop.Name = "wpTop"
        Me.wpTop.Size = New System.Drawing.Size(521, 415)
        Me.wpTop.TabIndex = 1
        '
        'mMeterHigh
        '
        Me.mMeterHigh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mMeterHigh.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.mMeterHigh.BarColor = System.Drawing.Color.Lime
        Me.mMeterHigh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mMeterHigh.ForeColor = System.Drawing.Color.White
        Me.mMeterHigh.Location = New System.Drawing.Point(3, 348)
        Me.mMeterHigh.Name = "mMeterHigh"
        Me.mMeterHigh.Size = New System.Drawing.Size(515, 29)
        Me.mMeterHigh.TabIndex = 10
        Me.mMeterHigh.TextFormat = "0.000 V"
        '
        'txtHighPoint
        '
        Me.txtHighPoint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHighPoint.Location = New System.Drawing.Point(3, 383)
        Me.txtHighPoint.Name = "txtHighPoint"
        Me.txtHighPoint.Size = New System.Drawing.Size(515, 29)
        Me.txtHighPoint.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 321)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 24)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "High-point Height:"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(-1, -1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(519, 322)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Move the forklift forks to a high position." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Measure the actual height f" & _
            "rom th ground to the top of the forks, and enter the measured height below."
        '
        'wpIntro
        '
        Me.wpIntro.Controls.Add(Me.lblIntro)
        Me.wpIntro.Location = New System.Drawing.Point(0, 0)
        Me.wpIntro.Margin = New System.Windows.Forms.Padding(6)
        Me.wpIntro.Name = "wpIntro"
        Me.wpIntro.Size = New System.Drawing.Size(513, 407)
        Me.wpIntro.TabIndex = 0
        '
        'lblIntro
        '
        Me.lblIntro.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIntro.Location = New System.Drawing.Point(6, 0)
        Me.lblIntro.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblIntro.Name = "lblIntro"
        Me.lblIntro.Size = New System.Drawing.Size(501, 407)
        Me.lblIntro.TabIndex = 0
        Me.lblIntro.Text = resources.GetString("lblIntro.Text")
        '
        'wpBottom
        '
        Me.wpBottom.Controls.Add(Me.mMeterLow)
        Me.wpBottom.Controls.Add(Me.txtLowPoint)
        Me.wpBottom.Controls.Add(Me.Label3)
        Me.wpBottom.Controls.Add(Me.Label4)
        Me.wpBottom.Location = New System.Drawing.Point(0, 0)
        Me.wpBottom.Margin = New System.Windows.Forms.Padding(6)
        Me.wpBottom.Name = "wpBottom"
        Me.wpBottom.Size = New System.Drawing.Size(513, 407)
        Me.wpBottom.TabIndex = 2
        '
        'mMeterLow
        '
        Me.mMeterLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mMeterLow.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.mMeterLow.BarColor = System.Drawing.Color.Lime
        Me.mMeterLow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mMeterLow.ForeColor = System.Drawing.Color.White
        Me.mMeterLow.Location = New System.Drawing.Point(3, 336)
        Me.mMeterLow.Name = "mMeterLow"
        Me.mMeterLow.Size = New System.Drawing.Size(507, 33)
        Me.mMeterLow.TabIndex = 14
        Me.mMeterLow.TextFormat = "0.000 V"
        '
        'txtLowPoint
        '
        Me.txtLowPoint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLowPoint.Location = New System.Drawing.Point(3, 375)
        Me.txtLowPoint.Name = "txtLowPoint"
        Me.txtLowPoint.Size = New System.Drawing.Size(507, 29)
        Me.txtLowPoint.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 309)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 24)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Low-point Height:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(3, -1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(507, 310)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Move the forklift forks to a low position." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Measure the actual height f" & _
            "rom th ground to the top of the forks, and enter the measured height below."
        '
        'wpError
        '
        Me.wpError.Controls.Add(Me.lblError)
        Me.wpError.Location = New System.Drawing.Point(0, 0)
        Me.wpError.Margin = New System.Windows.Forms.Padding(6)
        Me.wpError.Name = "wpError"
        Me.wpError.Size = New System.Drawing.Size(513, 407)
        Me.wpError.TabIndex = 4
        '
        'lblError
        '
        Me.lblError.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.Location = New System.Drawing.Point(3, -1)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(507, 409)
        Me.lblError.TabIndex = 0
        Me.lblError.Text = "Error text goes here."
        '
        'wpFinish
        '
        Me.wpFinish.Controls.Add(Me.Label5)
        Me.wpFinish.Location = New System.Drawing.Point(0, 0)
        Me.wpFinish.Margin = New System.Windows.Forms.Padding(6)
        Me.wpFinish.Name = "wpFinish"
        Me.wpFinish.Size = New System.Drawing.Size(513, 407)
        Me.wpFinish.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(3, -1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(507, 409)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Congratulations. You have completed the height calibration wizard." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press Fi" & _
            "nish to save the configuration data and close the wizard."
        '
        'frmHeightCal
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(727, 475)
        Me.ControlBox = False
        Me.Controls.Add(Me.clList)
        Me.Controls.Add(Me.wWizard)
        Me.Controls.Add(Me.butBack)
        Me.Controls.Add(Me.butNext)
        Me.Controls.Add(Me.butCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHeightCal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Height Calibration"
        Me.wWizard.ResumeLayout(False)
        Me.wpTop.ResumeLayout(False)
        Me.wpTop.PerformLayout()
        Me.wpIntro.ResumeLayout(False)
        Me.wpBottom.ResumeLayout(False)
        Me.wpBottom.PerformLayout()
        Me.wpError.ResumeLayout(False)
        Me.wpFinish.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butNext As System.Windows.Forms.Button
    Friend WithEvents butBack As System.Windows.Forms.Button
    Friend WithEvents wWizard As DalraDor.Wizard
    Friend WithEvents wpIntro As DalraDor.WizardPage
    Friend WithEvents wpTop As DalraDor.WizardPage
    Friend WithEvents wpBottom As DalraDor.WizardPage
    Friend WithEvents wpFinish As DalraDor.WizardPage
    Friend WithEvents lblIntro As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHighPoint As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mMeterHigh As DalraDor.ucMeter
    Friend WithEvents mMeterLow As DalraDor.ucMeter
    Friend WithEvents txtLowPoint As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents clList As DalraDor.CompletionList
    Friend WithEvents wpError As DalraDor.WizardPage
    Friend WithEvents lblError As System.Windows.Forms.Label
End Class
