<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguration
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
        Me.butOk = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbRfidDeviceType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRfidHost = New System.Windows.Forms.TextBox()
        Me.cbBarcodeDevice = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbBarcodeComPort = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtBarcodeNetworkAddress = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbHeightMeasureDevice = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tcTabs = New System.Windows.Forms.TabControl()
        Me.tpGeneral = New System.Windows.Forms.TabPage()
        Me.tpDatabase = New System.Windows.Forms.TabPage()
        Me.lblAuthenticationLabel = New System.Windows.Forms.Label()
        Me.cmbAuthentication = New System.Windows.Forms.ComboBox()
        Me.cmbServer = New System.Windows.Forms.ComboBox()
        Me.butTest = New System.Windows.Forms.Button()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.lblDatastoreLabel = New System.Windows.Forms.Label()
        Me.cmbDatastore = New System.Windows.Forms.ComboBox()
        Me.lblServerLabel = New System.Windows.Forms.Label()
        Me.lblUsernameLabel = New System.Windows.Forms.Label()
        Me.lblPasswordLabel = New System.Windows.Forms.Label()
        Me.tpDebug = New System.Windows.Forms.TabPage()
        Me.butLogOpen = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLogFile = New System.Windows.Forms.TextBox()
        Me.cbLogLevel = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tpStillageName = New System.Windows.Forms.TabPage()
        Me.butNameCsvBrowse = New System.Windows.Forms.Button()
        Me.lblNameResult = New System.Windows.Forms.Label()
        Me.butImport = New System.Windows.Forms.Button()
        Me.txtNameCsv = New System.Windows.Forms.TextBox()
        Me.lblNameCsvLabel = New System.Windows.Forms.Label()
        Me.tcTabs.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.tpDatabase.SuspendLayout()
        Me.tpDebug.SuspendLayout()
        Me.tpStillageName.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOk
        '
        Me.butOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOk.Location = New System.Drawing.Point(650, 507)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(102, 30)
        Me.butOk.TabIndex = 1
        Me.butOk.Text = "&OK"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(758, 507)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(102, 30)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "RFiD Device Type:"
        '
        'cbRfidDeviceType
        '
        Me.cbRfidDeviceType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbRfidDeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRfidDeviceType.FormattingEnabled = True
        Me.cbRfidDeviceType.Location = New System.Drawing.Point(206, 6)
        Me.cbRfidDeviceType.Name = "cbRfidDeviceType"
        Me.cbRfidDeviceType.Size = New System.Drawing.Size(628, 32)
        Me.cbRfidDeviceType.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "FX7500 Host:"
        '
        'txtRfidHost
        '
        Me.txtRfidHost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRfidHost.Location = New System.Drawing.Point(206, 44)
        Me.txtRfidHost.Name = "txtRfidHost"
        Me.txtRfidHost.Size = New System.Drawing.Size(628, 29)
        Me.txtRfidHost.TabIndex = 3
        '
        'cbBarcodeDevice
        '
        Me.cbBarcodeDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbBarcodeDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBarcodeDevice.FormattingEnabled = True
        Me.cbBarcodeDevice.Location = New System.Drawing.Point(206, 79)
        Me.cbBarcodeDevice.Name = "cbBarcodeDevice"
        Me.cbBarcodeDevice.Size = New System.Drawing.Size(628, 32)
        Me.cbBarcodeDevice.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(197, 24)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Barcode Device Type:"
        '
        'cbBarcodeComPort
        '
        Me.cbBarcodeComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbBarcodeComPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBarcodeComPort.FormattingEnabled = True
        Me.cbBarcodeComPort.Location = New System.Drawing.Point(206, 117)
        Me.cbBarcodeComPort.Name = "cbBarcodeComPort"
        Me.cbBarcodeComPort.Size = New System.Drawing.Size(628, 32)
        Me.cbBarcodeComPort.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(173, 24)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Barcode COM Port:"
        '
        'txtBarcodeNetworkAddress
        '
        Me.txtBarcodeNetworkAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcodeNetworkAddress.Location = New System.Drawing.Point(206, 155)
        Me.txtBarcodeNetworkAddress.Name = "txtBarcodeNetworkAddress"
        Me.txtBarcodeNetworkAddress.Size = New System.Drawing.Size(628, 29)
        Me.txtBarcodeNetworkAddress.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 158)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(194, 24)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Barcode Eth Address:"
        '
        'cbHeightMeasureDevice
        '
        Me.cbHeightMeasureDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbHeightMeasureDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHeightMeasureDevice.FormattingEnabled = True
        Me.cbHeightMeasureDevice.Location = New System.Drawing.Point(206, 190)
        Me.cbHeightMeasureDevice.Name = "cbHeightMeasureDevice"
        Me.cbHeightMeasureDevice.Size = New System.Drawing.Size(628, 32)
        Me.cbHeightMeasureDevice.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(133, 24)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Height Device:"
        '
        'tcTabs
        '
        Me.tcTabs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcTabs.Controls.Add(Me.tpGeneral)
        Me.tcTabs.Controls.Add(Me.tpDatabase)
        Me.tcTabs.Controls.Add(Me.tpDebug)
        Me.tcTabs.Controls.Add(Me.tpStillageName)
        Me.tcTabs.Location = New System.Drawing.Point(12, 12)
        Me.tcTabs.Name = "tcTabs"
        Me.tcTabs.SelectedIndex = 0
        Me.tcTabs.Size = New System.Drawing.Size(848, 486)
        Me.tcTabs.TabIndex = 0
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.cbRfidDeviceType)
        Me.tpGeneral.Controls.Add(Me.Label1)
        Me.tpGeneral.Controls.Add(Me.Label2)
        Me.tpGeneral.Controls.Add(Me.txtRfidHost)
        Me.tpGeneral.Controls.Add(Me.cbHeightMeasureDevice)
        Me.tpGeneral.Controls.Add(Me.Label3)
        Me.tpGeneral.Controls.Add(Me.Label6)
        Me.tpGeneral.Controls.Add(Me.cbBarcodeDevice)
        Me.tpGeneral.Controls.Add(Me.txtBarcodeNetworkAddress)
        Me.tpGeneral.Controls.Add(Me.Label4)
        Me.tpGeneral.Controls.Add(Me.Label5)
        Me.tpGeneral.Controls.Add(Me.cbBarcodeComPort)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 33)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tpGeneral.Size = New System.Drawing.Size(840, 449)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Text = "General"
        Me.tpGeneral.UseVisualStyleBackColor = True
        '
        'tpDatabase
        '
        Me.tpDatabase.Controls.Add(Me.lblAuthenticationLabel)
        Me.tpDatabase.Controls.Add(Me.cmbAuthentication)
        Me.tpDatabase.Controls.Add(Me.cmbServer)
        Me.tpDatabase.Controls.Add(Me.butTest)
        Me.tpDatabase.Controls.Add(Me.txtPassword)
        Me.tpDatabase.Controls.Add(Me.txtUsername)
        Me.tpDatabase.Controls.Add(Me.lblDatastoreLabel)
        Me.tpDatabase.Controls.Add(Me.cmbDatastore)
        Me.tpDatabase.Controls.Add(Me.lblServerLabel)
        Me.tpDatabase.Controls.Add(Me.lblUsernameLabel)
        Me.tpDatabase.Controls.Add(Me.lblPasswordLabel)
        Me.tpDatabase.Location = New System.Drawing.Point(4, 22)
        Me.tpDatabase.Name = "tpDatabase"
        Me.tpDatabase.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDatabase.Size = New System.Drawing.Size(840, 460)
        Me.tpDatabase.TabIndex = 1
        Me.tpDatabase.Text = "Database"
        Me.tpDatabase.UseVisualStyleBackColor = True
        '
        'lblAuthenticationLabel
        '
        Me.lblAuthenticationLabel.AutoSize = True
        Me.lblAuthenticationLabel.Location = New System.Drawing.Point(6, 47)
        Me.lblAuthenticationLabel.Name = "lblAuthenticationLabel"
        Me.lblAuthenticationLabel.Size = New System.Drawing.Size(134, 24)
        Me.lblAuthenticationLabel.TabIndex = 2
        Me.lblAuthenticationLabel.Text = "Authentication:"
        '
        'cmbAuthentication
        '
        Me.cmbAuthentication.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuthentication.FormattingEnabled = True
        Me.cmbAuthentication.Items.AddRange(New Object() {"Windows Authentication", "SQL Server Authentication"})
        Me.cmbAuthentication.Location = New System.Drawing.Point(164, 44)
        Me.cmbAuthentication.Name = "cmbAuthentication"
        Me.cmbAuthentication.Size = New System.Drawing.Size(670, 32)
        Me.cmbAuthentication.TabIndex = 3
        '
        'cmbServer
        '
        Me.cmbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbServer.FormattingEnabled = True
        Me.cmbServer.Location = New System.Drawing.Point(164, 6)
        Me.cmbServer.Name = "cmbServer"
        Me.cmbServer.Size = New System.Drawing.Size(670, 32)
        Me.cmbServer.TabIndex = 1
        '
        'butTest
        '
        Me.butTest.Location = New System.Drawing.Point(6, 190)
        Me.butTest.Name = "butTest"
        Me.butTest.Size = New System.Drawing.Size(198, 30)
        Me.butTest.TabIndex = 10
        Me.butTest.Text = "&Test Connection"
        Me.butTest.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(203, 117)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(631, 29)
        Me.txtPassword.TabIndex = 7
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(203, 82)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(631, 29)
        Me.txtUsername.TabIndex = 5
        '
        'lblDatastoreLabel
        '
        Me.lblDatastoreLabel.AutoSize = True
        Me.lblDatastoreLabel.Location = New System.Drawing.Point(6, 155)
        Me.lblDatastoreLabel.Name = "lblDatastoreLabel"
        Me.lblDatastoreLabel.Size = New System.Drawing.Size(93, 24)
        Me.lblDatastoreLabel.TabIndex = 8
        Me.lblDatastoreLabel.Text = "Datastore:"
        '
        'cmbDatastore
        '
        Me.cmbDatastore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDatastore.FormattingEnabled = True
        Me.cmbDatastore.Location = New System.Drawing.Point(164, 152)
        Me.cmbDatastore.Name = "cmbDatastore"
        Me.cmbDatastore.Size = New System.Drawing.Size(670, 32)
        Me.cmbDatastore.TabIndex = 9
        '
        'lblServerLabel
        '
        Me.lblServerLabel.AutoSize = True
        Me.lblServerLabel.Location = New System.Drawing.Point(6, 9)
        Me.lblServerLabel.Name = "lblServerLabel"
        Me.lblServerLabel.Size = New System.Drawing.Size(123, 24)
        Me.lblServerLabel.TabIndex = 0
        Me.lblServerLabel.Text = "Server name:"
        '
        'lblUsernameLabel
        '
        Me.lblUsernameLabel.AutoSize = True
        Me.lblUsernameLabel.Location = New System.Drawing.Point(45, 85)
        Me.lblUsernameLabel.Name = "lblUsernameLabel"
        Me.lblUsernameLabel.Size = New System.Drawing.Size(62, 24)
        Me.lblUsernameLabel.TabIndex = 4
        Me.lblUsernameLabel.Text = "Login:"
        '
        'lblPasswordLabel
        '
        Me.lblPasswordLabel.AutoSize = True
        Me.lblPasswordLabel.Location = New System.Drawing.Point(45, 120)
        Me.lblPasswordLabel.Name = "lblPasswordLabel"
        Me.lblPasswordLabel.Size = New System.Drawing.Size(97, 24)
        Me.lblPasswordLabel.TabIndex = 6
        Me.lblPasswordLabel.Text = "Password:"
        '
        'tpDebug
        '
        Me.tpDebug.Controls.Add(Me.butLogOpen)
        Me.tpDebug.Controls.Add(Me.Label8)
        Me.tpDebug.Controls.Add(Me.txtLogFile)
        Me.tpDebug.Controls.Add(Me.cbLogLevel)
        Me.tpDebug.Controls.Add(Me.Label7)
        Me.tpDebug.Location = New System.Drawing.Point(4, 22)
        Me.tpDebug.Name = "tpDebug"
        Me.tpDebug.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDebug.Size = New System.Drawing.Size(840, 460)
        Me.tpDebug.TabIndex = 2
        Me.tpDebug.Text = "Debug"
        Me.tpDebug.UseVisualStyleBackColor = True
        '
        'butLogOpen
        '
        Me.butLogOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butLogOpen.Location = New System.Drawing.Point(732, 44)
        Me.butLogOpen.Name = "butLogOpen"
        Me.butLogOpen.Size = New System.Drawing.Size(102, 29)
        Me.butLogOpen.TabIndex = 3
        Me.butLogOpen.Text = "Open"
        Me.butLogOpen.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 24)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Log file:"
        '
        'txtLogFile
        '
        Me.txtLogFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogFile.Location = New System.Drawing.Point(129, 44)
        Me.txtLogFile.Name = "txtLogFile"
        Me.txtLogFile.ReadOnly = True
        Me.txtLogFile.Size = New System.Drawing.Size(597, 29)
        Me.txtLogFile.TabIndex = 3
        '
        'cbLogLevel
        '
        Me.cbLogLevel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLogLevel.FormattingEnabled = True
        Me.cbLogLevel.Items.AddRange(New Object() {"None", "Exception", "Warning", "Info", "Trace"})
        Me.cbLogLevel.Location = New System.Drawing.Point(129, 6)
        Me.cbLogLevel.Name = "cbLogLevel"
        Me.cbLogLevel.Size = New System.Drawing.Size(705, 32)
        Me.cbLogLevel.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Log level:"
        '
        'tpStillageName
        '
        Me.tpStillageName.Controls.Add(Me.butNameCsvBrowse)
        Me.tpStillageName.Controls.Add(Me.lblNameResult)
        Me.tpStillageName.Controls.Add(Me.butImport)
        Me.tpStillageName.Controls.Add(Me.txtNameCsv)
        Me.tpStillageName.Controls.Add(Me.lblNameCsvLabel)
        Me.tpStillageName.Location = New System.Drawing.Point(4, 33)
        Me.tpStillageName.Name = "tpStillageName"
        Me.tpStillageName.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStillageName.Size = New System.Drawing.Size(840, 449)
        Me.tpStillageName.TabIndex = 3
        Me.tpStillageName.Text = "Stillage Names"
        Me.tpStillageName.UseVisualStyleBackColor = True
        '
        'butNameCsvBrowse
        '
        Me.butNameCsvBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butNameCsvBrowse.Location = New System.Drawing.Point(724, 6)
        Me.butNameCsvBrowse.Name = "butNameCsvBrowse"
        Me.butNameCsvBrowse.Size = New System.Drawing.Size(110, 37)
        Me.butNameCsvBrowse.TabIndex = 7
        Me.butNameCsvBrowse.Text = "Browse..."
        Me.butNameCsvBrowse.UseVisualStyleBackColor = True
        '
        'lblNameResult
        '
        Me.lblNameResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameResult.Location = New System.Drawing.Point(6, 89)
        Me.lblNameResult.Name = "lblNameResult"
        Me.lblNameResult.Size = New System.Drawing.Size(828, 346)
        Me.lblNameResult.TabIndex = 9
        Me.lblNameResult.Text = "CSV file must contain column header." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CSV file nust" & _
    " contain a column called ""RFID"", and a column called ""Name"" or ""CONTAINER_NAME""." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Column names and RFID valu" & _
    "es are case-sensitive."
        '
        'butImport
        '
        Me.butImport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butImport.Location = New System.Drawing.Point(6, 49)
        Me.butImport.Name = "butImport"
        Me.butImport.Size = New System.Drawing.Size(828, 37)
        Me.butImport.TabIndex = 8
        Me.butImport.Text = "Import"
        Me.butImport.UseVisualStyleBackColor = True
        '
        'txtNameCsv
        '
        Me.txtNameCsv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNameCsv.Location = New System.Drawing.Point(130, 9)
        Me.txtNameCsv.Name = "txtNameCsv"
        Me.txtNameCsv.ReadOnly = True
        Me.txtNameCsv.Size = New System.Drawing.Size(588, 29)
        Me.txtNameCsv.TabIndex = 6
        '
        'lblNameCsvLabel
        '
        Me.lblNameCsvLabel.AutoSize = True
        Me.lblNameCsvLabel.Location = New System.Drawing.Point(6, 12)
        Me.lblNameCsvLabel.Name = "lblNameCsvLabel"
        Me.lblNameCsvLabel.Size = New System.Drawing.Size(118, 24)
        Me.lblNameCsvLabel.TabIndex = 5
        Me.lblNameCsvLabel.Text = "Stillage CSV:"
        '
        'frmConfiguration
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(872, 549)
        Me.ControlBox = False
        Me.Controls.Add(Me.tcTabs)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOk)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.tcTabs.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpGeneral.PerformLayout()
        Me.tpDatabase.ResumeLayout(False)
        Me.tpDatabase.PerformLayout()
        Me.tpDebug.ResumeLayout(False)
        Me.tpDebug.PerformLayout()
        Me.tpStillageName.ResumeLayout(False)
        Me.tpStillageName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbRfidDeviceType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRfidHost As System.Windows.Forms.TextBox
    Friend WithEvents cbBarcodeDevice As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbBarcodeComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtBarcodeNetworkAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbHeightMeasureDevice As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tcTabs As System.Windows.Forms.TabControl
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpDatabase As System.Windows.Forms.TabPage
    Friend WithEvents lblAuthenticationLabel As System.Windows.Forms.Label
    Friend WithEvents cmbAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents cmbServer As System.Windows.Forms.ComboBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblDatastoreLabel As System.Windows.Forms.Label
    Friend WithEvents butTest As System.Windows.Forms.Button
    Friend WithEvents cmbDatastore As System.Windows.Forms.ComboBox
    Friend WithEvents lblServerLabel As System.Windows.Forms.Label
    Friend WithEvents lblUsernameLabel As System.Windows.Forms.Label
    Friend WithEvents lblPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents tpDebug As System.Windows.Forms.TabPage
    Friend WithEvents cbLogLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLogFile As System.Windows.Forms.TextBox
    Friend WithEvents butLogOpen As System.Windows.Forms.Button
    Friend WithEvents tpStillageName As System.Windows.Forms.TabPage
    Friend WithEvents butNameCsvBrowse As System.Windows.Forms.Button
    Friend WithEvents lblNameResult As System.Windows.Forms.Label
    Friend WithEvents butImport As System.Windows.Forms.Button
    Friend WithEvents txtNameCsv As System.Windows.Forms.TextBox
    Friend WithEvents lblNameCsvLabel As System.Windows.Forms.Label
End Class
