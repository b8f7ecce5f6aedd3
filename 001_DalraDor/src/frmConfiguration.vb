' A settings form for the RFID, barcode and height-measure devices, the log level and the SQL
' Server connection, which can also import stillage names from a CSV file. On load, the device
' lists are filled from enum names and serial ports, and then the current Settings values are
' copied into the controls. OK compares the controls with Settings to find which devices changed,
' writes everything back, saves and reopens only those devices. The server and database lists are
' filled only when dropped down, and two flags record whether each list is still current. The
' import button parses the CSV, normalises the RFID values, stores them and then signals the
' change.
Imports System.IO
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class frmConfiguration
 
    ''' <summary>
    ''' Set after the first network discovery that does not throw, so the slow server scan runs at
    ''' most once per form instance.
    ''' </summary>
    Dim m_blnServersPopulated As Boolean = False
    ''' <summary>
    ''' True while the database list matches the current server text; any edit to the server clears
    ''' it so the next drop-down queries again.
    ''' </summary>
    Dim m_blnDatastoresValid As Boolean = False

    Private Sub frmConfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    
        ' The lists are filled before LoadSettings so that the values it assigns to the combos
        ' have matching items to select.
        PopulateCombos()
        LoadSettings()

    End Sub

    Private Sub butOk_Click(sender As Object, e As EventArgs) Handles butOk.Click

        SaveSettings()
        ' Cancel also calls PopForm but skips SaveSettings, so none of the control values reach
        ' Settings.
        PopForm(Me)

    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click

        PopForm(Me)

    End Sub

    Private Sub cmbServer_TextChanged(sender As Object, e As EventArgs) Handles cmbServer.TextChanged

        ' Any change to the server text, whether typed or picked, empties the database list and
        ' forces a fresh query for the new server.
        m_blnDatastoresValid = False
        cmbDatastore.Items.Clear()

    End Sub

    Private Sub cmbAuthentication_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAuthentication.SelectedIndexChanged

        ' Index 1 is SQL Server authentication, and only then are a login and password used; index
        ' 0 (Windows) disables both boxes.
        txtUsername.Enabled = (cmbAuthentication.SelectedIndex = 1)
        txtPassword.Enabled = (cmbAuthentication.SelectedIndex = 1)

    End Sub

    Private Sub cmbServer_DropDown(sender As Object, e As EventArgs) Handles cmbServer.DropDown

        ' If discovery throws, the empty Catch leaves the flag False, so the scan is tried again
        ' on the next drop-down.
        If Not m_blnServersPopulated Then

            Try

                Me.Cursor = Cursors.WaitCursor

                PopulateNetworkServers(cmbServer)

                m_blnServersPopulated = True

            Catch ex As Exception
            Finally

                Me.Cursor = Cursors.Default

            End Try

        End If

    End Sub

    Private Sub cmbDatastore_DropDown(sender As Object, e As EventArgs) Handles cmbDatastore.DropDown

        ' No query is made until the server has text, and under SQL Server authentication the login
        ' and password too, or while the list is still current for this server.
        If cmbServer.Text.Length = 0 OrElse (cmbAuthentication.SelectedIndex = 1 AndAlso (txtUsername.Text.Length = 0 OrElse txtPassword.Text.Length = 0)) OrElse m_blnDatastoresValid Then

            Exit Sub

        End If

        Me.Cursor = Cursors.WaitCursor

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Index 0 maps to integrated security, so Windows authentication passes True and the
            ' username and password are ignored by the connection.
            PopulateDataStores(cmbServer.Text, (cmbAuthentication.SelectedIndex = 0), txtUsername.Text, txtPassword.Text, cmbDatastore)

            ' This is reached only if the query succeeded; on an exception the flag stays False
            ' and the next drop-down retries.
            m_blnDatastoresValid = True

        Catch ex As Exception
        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub butTest_Click(sender As Object, e As EventArgs) Handles butTest.Click

        ' The controls themselves are passed so that TestConnection can put focus on whichever
        ' field is missing.
        TestConnection(cmbServer, (cmbAuthentication.SelectedIndex = 0), txtUsername, txtPassword, cmbDatastore)

    End Sub


    Private Sub butLogOpen_Click(sender As Object, e As EventArgs) Handles butLogOpen.Click

        ' The path is wrapped in quotes so that a log path containing spaces reaches notepad as a
        ' single argument.
        Process.Start("notepad.exe", """" & txtLogFile.Text & """")

    End Sub

    Private Sub butNameCsvBrowse_Click(sender As Object, e As EventArgs) Handles butNameCsvBrowse.Click

        Using Dialog As OpenFileDialog = New OpenFileDialog

            Dialog.Title = "Select Stillage CSV"
            Dialog.Filter = "CSV File|*.csv|All Files (*.*)|*.*"
            Dialog.DefaultExt = ".csv"

            If Dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                txtNameCsv.Text = Dialog.FileName

            End If

        End Using

    End Sub

    Private Sub butImport_Click(sender As Object, e As EventArgs) Handles butImport.Click

        Dim tblStillageNames As DataTable

        Try

            ' Me.Update repaints the label at once, because the parsing and import that follow run
            ' on the UI thread and would otherwise block the repaint.
            lblNameResult.Text = "Reading CSV file..."
            Me.Update()

            Using stream As FileStream = New FileStream(txtNameCsv.Text, FileMode.Open, FileAccess.Read)

                tblStillageNames = ReadCsv(stream, True)

            End Using

            ' A CONTAINER_NAME header is accepted in place of Name, but only when no Name column
            ' already exists, so that a file with both columns keeps its own Name.
            If Not tblStillageNames.Columns.Contains("Name") AndAlso tblStillageNames.Columns.Contains("CONTAINER_NAME") Then

                tblStillageNames.Columns("CONTAINER_NAME").ColumnName = "Name"

            End If

            If (Not tblStillageNames.Columns.Contains("RFID")) Then

                lblNameResult.Text = "Failed to read/parse CSV file." & vbCrLf & vbCrLf & "CSV file does not contain column ""RFID"""
                Exit Sub

            End If

            If (Not tblStillageNames.Columns.Contains("Name")) Then

                lblNameResult.Text = "Failed to read/parse CSV file." & vbCrLf & vbCrLf & "CSV file does not contain column ""Name"""
                Exit Sub

            End If

            ' RFID values are normalised so that differently written tags compare equal; for
            ' example "e2-00 1a" becomes "E2001A". CStr on a null cell throws and is reported as a
            ' parse failure.
            Dim intRfidColumn As Integer = tblStillageNames.Columns("RFID").Ordinal

            For Each row As DataRow In tblStillageNames.Rows

                row(intRfidColumn) = CStr(row(intRfidColumn)).Replace(" ", "").Replace("-", "").ToUpper

            Next

        Catch ex As Exception

            lblNameResult.Text = "Failed to read/parse CSV file." & vbCrLf & vbCrLf & ex.GetType().Name & ": " & ex.Message
            Exit Sub

        End Try

        ' Parse errors and store errors are caught separately so the label can say which stage
        ' failed.
        Try

            lblNameResult.Text = "Importing stillages..."
            Me.Update()

            DataStore.StoreStillageNames(tblStillageNames)

        Catch ex As Exception

            lblNameResult.Text = "Failed to import stillages." & vbCrLf & vbCrLf & ex.GetType().Name & ": " & ex.Message
            Exit Sub

        End Try

        lblNameResult.Text = "Stillages imported successfully."

        ' Listeners are told about new names only after StoreStillageNames has returned without an
        ' exception.
        clsApplicationMessenger.Instance.InformStillageNamesChanged()

    End Sub

    Private Sub PopulateCombos()

        Dim strName As String

        'Populate device type comboboxes:
        cbRfidDeviceType.Items.Clear()
        For Each strName In [Enum].GetNames(GetType(clsSettings.RfidDeviceTypeEnum))

            cbRfidDeviceType.Items.Add(strName)

        Next

        cbBarcodeDevice.Items.Clear()
        For Each strName In [Enum].GetNames(GetType(clsSettings.BarcodeReaderDeviceTypeEnum))

            cbBarcodeDevice.Items.Add(strName)

        Next

        'Populate COM Ports:
        cbBarcodeComPort.Items.Clear()
        'Use empty string to allow user not to specify COM port:
        cbBarcodeComPort.Items.Add("")

        ' The blank first entry lets the user leave the barcode reader without a COM port; any
        ' ports found follow it in the order GetPortNames returns them.
        For Each strName In System.IO.Ports.SerialPort.GetPortNames()

            cbBarcodeComPort.Items.Add(strName)

        Next

        'Populate height measure devices:
        cbHeightMeasureDevice.Items.Clear()
        For Each strName In [Enum].GetNames(GetType(clsSettings.HeightMeasureDeviceTypeEnum))

            cbHeightMeasureDevice.Items.Add(strName)

        Next

    End Sub

    Private Sub LoadSettings()

        Dim connectionStringBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder

        'Load RFiD device settings:
        cbRfidDeviceType.Text = Settings.RfidDeviceType.ToString
        txtRfidHost.Text = Settings.RfidDeviceHost

        'Load barcode device settings:
        cbBarcodeDevice.Text = Settings.BarcodeReaderDeviceType.ToString
        cbBarcodeComPort.Text = Settings.BarcodeReaderSerialPort
        txtBarcodeNetworkAddress.Text = Settings.BarcodeReaderNetworkAddress

        cbHeightMeasureDevice.Text = Settings.HeightMeasureDevice.ToString

        'Load logging settings:
        cbLogLevel.SelectedIndex = CType(Settings.LogLevel, Integer)
        txtLogFile.Text = Path.Combine(clsSettings.SettingsPath, "application.log")

        'Load database settings:

        cmbAuthentication.SelectedIndex = 0 'Windows

        ' Authentication was already set to Windows, so if the stored connection string fails to
        ' parse, the form still shows a valid choice, and the empty Catch keeps whatever fields
        ' were filled before the failure.
        Try

            'Populate connection string builder from the connection string stored in the settings file:
            connectionStringBuilder.ConnectionString = Settings.CleartextConnectionString

            cmbServer.Text = connectionStringBuilder.DataSource
            txtUsername.Text = connectionStringBuilder.UserID
            txtPassword.Text = connectionStringBuilder.Password
            cmbDatastore.Text = connectionStringBuilder.InitialCatalog
            ' IntegratedSecurity True selects index 0 (Windows) and False selects index 1 (SQL
            ' Server); IIf returns Object, hence the CInt.
            cmbAuthentication.SelectedIndex = CInt(IIf(connectionStringBuilder.IntegratedSecurity, 0, 1))

        Catch ex As Exception
        End Try

    End Sub

    Private Sub SaveSettings()

        ' This starts at the enum's zero value, and each device whose settings differ gets its bit
        ' ORed in, so reopening touches only the changed devices.
        Dim dbmReopenedDevices As DeviceBitmap
        Dim connectionStringBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder

        'Save RFiD device settings:
        'Ensure nothing else is writing to the config record
        SyncLock DeviceManager

            ' The comparisons must run before the assignments below, because afterwards Settings
            ' would already hold the new values and no change would be seen.
            If ((Not cbRfidDeviceType.Text = Settings.RfidDeviceType.ToString) OrElse (Not txtRfidHost.Text = Settings.RfidDeviceHost)) Then

                dbmReopenedDevices = dbmReopenedDevices Or DeviceBitmap.RfidDevice

            End If

            If ((Not cbBarcodeDevice.Text = Settings.BarcodeReaderDeviceType.ToString) OrElse
                (Not cbBarcodeComPort.Text = Settings.BarcodeReaderSerialPort) OrElse
                (Not txtBarcodeNetworkAddress.Text = Settings.BarcodeReaderNetworkAddress)) Then

                dbmReopenedDevices = dbmReopenedDevices Or DeviceBitmap.BarcodeDevice

            End If

            If Not cbHeightMeasureDevice.Text = Settings.HeightMeasureDevice.ToString Then
                dbmReopenedDevices = dbmReopenedDevices Or DeviceBitmap.AnalogDevice

            End If

            ' Enum.Parse throws unless the text is a member name of the enum; the combos are
            ' filled with exactly those names by PopulateCombos.
            Settings.RfidDeviceType = CType([Enum].Parse(GetType(clsSettings.RfidDeviceTypeEnum), cbRfidDeviceType.Text), clsSettings.RfidDeviceTypeEnum)
            Settings.RfidDeviceHost = txtRfidHost.Text

            Settings.BarcodeReaderDeviceType = CType([Enum].Parse(GetType(clsSettings.BarcodeReaderDeviceTypeEnum), cbBarcodeDevice.Text), clsSettings.BarcodeReaderDeviceTypeEnum)
            Settings.BarcodeReaderSerialPort = cbBarcodeComPort.Text
            Settings.BarcodeReaderNetworkAddress = txtBarcodeNetworkAddress.Text

            Settings.HeightMeasureDevice = CType([Enum].Parse(GetType(clsSettings.HeightMeasureDeviceTypeEnum), cbHeightMeasureDevice.Text), clsSettings.HeightMeasureDeviceTypeEnum)

        End SyncLock

        'Save logging settings:
        Settings.LogLevel = CType(cbLogLevel.SelectedIndex, Log.LogLevel)

        'Save database settings:

        'Populate connection string builder from current content of form controls:
        connectionStringBuilder.DataSource = cmbServer.Text
        connectionStringBuilder.UserID = txtUsername.Text
        connectionStringBuilder.Password = txtPassword.Text
        connectionStringBuilder.InitialCatalog = cmbDatastore.Text
        connectionStringBuilder.IntegratedSecurity = (cmbAuthentication.SelectedIndex = 0)
        ' This is the same 15-second connect timeout used when listing databases and when testing
        ' the connection.
        connectionStringBuilder.ConnectTimeout = 15

        'Save connection string:
        Settings.CleartextConnectionString = connectionStringBuilder.ConnectionString

        'Write settings to disk:
        SyncLock DeviceManager

            ' The second lock is taken only around writing the file, so device reopening below
            ' runs without holding DeviceManager.
            Settings.SaveSettings()

        End SyncLock

        ' Reopening comes after the save, so the devices start from the values just written; if
        ' the bitmap is zero, no device bit is set.
        DeviceManager.ReopenDevices(dbmReopenedDevices)

    End Sub

    Private Sub PopulateNetworkServers(ByVal cmbServer As ComboBox)

        'Discover network Sql Servers, and populate dropdown:
        Dim dtNetworkServers As DataTable
        Dim drNetworkServer As DataRow

        'Clear old server list:
        cmbServer.Items.Clear()

        ' GetDataSources is the blocking network scan. It returns one row per instance, and an
        ' empty InstanceName marks a default instance.
        dtNetworkServers = SqlDataSourceEnumerator.Instance.GetDataSources()
        Try

            For Each drNetworkServer In dtNetworkServers.Rows

                If drNetworkServer("InstanceName").ToString = "" Then

                    cmbServer.Items.Add(drNetworkServer("ServerName"))

                Else

                    ' A named instance is shown as server and instance joined by a backslash; for
                    ' example, ServerName SRV1 and InstanceName SQLEXPRESS give "SRV1\SQLEXPRESS".
                    cmbServer.Items.Add((drNetworkServer("ServerName").ToString & "\" & drNetworkServer("InstanceName").ToString))

                End If

            Next

        Finally

            If Not dtNetworkServers Is Nothing Then

                dtNetworkServers.Dispose()

            End If

        End Try

    End Sub


    Private Sub PopulateDataStores(ByVal strServer As String, ByVal blnIntegratedSecurity As Boolean, ByVal strUsername As String, _
ByVal strPassword As String, ByVal cmbDatastore As ComboBox)

        'Attempt to retrieve list of databases from the selected Sql Server, and populate dropdown:
        Dim connectionStringBuilder As SqlConnectionStringBuilder

        ' No InitialCatalog is set here because the database is what the user is about to choose,
        ' so the login's default database is used.
        connectionStringBuilder = New SqlConnectionStringBuilder

        connectionStringBuilder.DataSource = strServer
        connectionStringBuilder.UserID = strUsername
        connectionStringBuilder.Password = strPassword
        connectionStringBuilder.IntegratedSecurity = blnIntegratedSecurity
        connectionStringBuilder.ConnectTimeout = 15

        Using connection As SqlConnection = New SqlConnection(connectionStringBuilder.ConnectionString)

            connection.Open()

            Using command As SqlCommand = New SqlCommand("SELECT name FROM master..sysdatabases", connection)

                ' The catalogue query is allowed only one second after the connection opens, while
                ' the connection itself may take up to fifteen.
                command.CommandTimeout = 1

                Dim dr As SqlDataReader = command.ExecuteReader

                While dr.Read

                    ' Names are appended rather than replacing the list, because clearing is left
                    ' to cmbServer_TextChanged.
                    cmbDatastore.Items.Add(dr("name"))

                End While

                dr.Close()

            End Using

        End Using


    End Sub

    Private Sub TestConnection(ByVal cmbServer As ComboBox, ByVal blnIntegratedSecurity As Boolean, ByVal txtUsername As TextBox, ByVal txtPassword As TextBox, ByVal cmbDatastore As ComboBox)

        'Test the connection string we've just built.

        Dim connectionStringBuilder As SqlConnectionStringBuilder

        ' The checks run in field order and stop at the first gap, so the user is sent to the
        ' earliest missing field.
        If cmbServer.Text.Length = 0 Then

            MsgBox("Please select a server.", MsgBoxStyle.Critical, "Test Connection")
            cmbServer.Focus()
            Exit Sub

        End If

        ' The username and password are required only for SQL Server authentication, when
        ' blnIntegratedSecurity is False.
        If (txtUsername.Text.Length = 0 And Not blnIntegratedSecurity) Then

            MsgBox("Please enter a username.", MsgBoxStyle.Critical, "Test Connection")
            txtUsername.Focus()
            Exit Sub

        End If

        If (txtPassword.Text.Length = 0 And Not blnIntegratedSecurity) Then

            MsgBox("Please enter a password.", MsgBoxStyle.Critical, "Test Connection")
            txtPassword.Focus()
            Exit Sub

        End If

        If cmbDatastore.Text.Length = 0 Then

            MsgBox("Please select a data store.", MsgBoxStyle.Critical, "Test Connection")
            cmbDatastore.Focus()
            Exit Sub

        End If

        Me.Cursor = Cursors.WaitCursor

        Try

            'Create new connection string builder from values in form controls:
            connectionStringBuilder = New SqlConnectionStringBuilder

            connectionStringBuilder.DataSource = cmbServer.Text
            connectionStringBuilder.UserID = txtUsername.Text
            connectionStringBuilder.Password = txtPassword.Text
            connectionStringBuilder.InitialCatalog = cmbDatastore.Text
            connectionStringBuilder.IntegratedSecurity = blnIntegratedSecurity
            connectionStringBuilder.ConnectTimeout = 15

            ' Success means only that Open returned without an exception; the Using block closes
            ' the connection straight away and no query is run.
            Using connection As SqlConnection = New SqlConnection(connectionStringBuilder.ConnectionString)

                connection.Open()

            End Using

            MsgBox("Connection successful!", , "Test Connection")

        Catch ex As Exception

            ' Any failure, such as a bad login, a wrong database or a timeout, is shown with the
            ' exception's own message.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Test Connection")

        End Try

        Me.Cursor = Cursors.Default

    End Sub

End Class
