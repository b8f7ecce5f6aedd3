''' <summary>
''' The central SQL Server jobs against the stand-in in stubs/SqlServer, started on a free loopback
''' port: upload of finished movements, Test connection and the database list.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Passed to the server process on its command line and used again in ConnectionString, so the
    ''' two always agree.
    ''' </summary>
    Private Const USER As String = "tracker"
    Private Const PASSWORD As String = "Fork-Lift1"

    ''' <summary>Runs the SQL Server stand-in until disposed.</summary>
    Private Class StandIn
        Implements IDisposable

        ''' <summary>
        ''' The server process, killed on Dispose.
        ''' </summary>
        Private m_pServer As Process
        Public ReadOnly Port As Integer
        Public ReadOnly DataFolder As String

        ''' <summary>
        ''' Port 0 makes the server pick a free port. A nonzero port lets a second server take over
        ''' an earlier one's port, so a connection string already saved in the settings still
        ''' reaches it.
        ''' </summary>
        Public Sub New(Optional intPort As Integer = 0)
            DataFolder = Path.Combine(Path.GetTempPath(), "dalrador-tests", Guid.NewGuid().ToString("N"))
            ' The program path and the data folder are quoted so paths with spaces stay single
            ' arguments.
            Dim psInfo As New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --user {2} --password {3} --data ""{4}"" --database Tracking",
                                                                    Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStandIn.exe"), intPort, USER, PASSWORD, DataFolder))
            psInfo.UseShellExecute = False
            psInfo.RedirectStandardOutput = True
            m_pServer = Process.Start(psInfo)
            ' Blocks until the server writes its first line, so the server is listening before the
            ' test goes on; the last comma-separated field of that line is the port.
            Port = Integer.Parse(m_pServer.StandardOutput.ReadLine().Split(","c).Last())
            ' The rest of the output is drained so the server never stalls on a full pipe.
            m_pServer.StandardOutput.BaseStream.CopyToAsync(Stream.Null)
        End Sub

        ''' <summary>
        ''' Each line is one row the server received. With no file yet, an empty array is returned,
        ''' so a WaitFor on the length keeps polling.
        ''' </summary>
        Public Function Rows() As String()
            Dim strFile As String = Path.Combine(DataFolder, "RTX_SIMS_TRAN_MOVEMENTS.txt")
            If Not File.Exists(strFile) Then Return New String() {}
            Return File.ReadAllLines(strFile)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Waits for the exit so the port is free before the test carries on.
            If Not m_pServer.HasExited Then m_pServer.Kill()
            m_pServer.WaitForExit()
        End Sub
    End Class

    Private Shared Function ConnectionString(intPort As Integer) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog=Tracking;User ID={1};Password={2};Connect Timeout=5", intPort, USER, PASSWORD)
    End Function

    ''' <summary>
    ''' One pick-up at R01A1, 1.5 followed by a set-down at R09Z9, 0.25; the tests below check these
    ''' values in the uploaded row.
    ''' </summary>
    Private Shared Sub MoveOnce(ahApp As AppHost, strTag As String)
        Dim frmPage As frmMovements = ahApp.Movements
        ' Entered on the window's thread, as the keypad dialogs do.
        AppHost.OnUi(frmPage, Sub()
                                  DeviceManager.Location = "R01A1"
                                  DeviceManager.SetManualHeight(1.5D)
                                  DeviceManager.Tag = strTag
                              End Sub)
        ' Polls, reading Tappable on the window's thread each time, until the pick-up button
        ' accepts a tap.
        AppHost.WaitFor(Function() AppHost.OnUi(frmPage, Function() frmPage.ittPickUp.Tappable))
        ' Pick-up, the move and set-down run in one call on the window's thread, so no other
        ' window work can come between them.
        AppHost.OnUi(frmPage, Sub()
                                  AppHost.Tap(frmPage.ittPickUp)
                                  DeviceManager.Location = "R09Z9"
                                  DeviceManager.SetManualHeight(0.25D)
                                  AppHost.Tap(frmPage.ittSetDown)
                              End Sub)
        ' Set-down has to end the movement; otherwise nothing would be ready for upload.
        Assert.False(DataStore.MovementInProgress)
    End Sub

    Private Shared Function LocalRows(ahApp As AppHost) As Integer
        ' Opens the local store directly through SQLite, at the file the program keeps under its
        ' data home.
        Using scConnection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(ahApp.DataHome, "DalraDor", "DataStore.sdf"))
            scConnection.Open()
            Using scCommand As New Mono.Data.Sqlite.SqliteCommand("SELECT COUNT(*) FROM Movements", scConnection)
                ' SQLite returns COUNT as a 64-bit integer, so it is converted.
                Return CInt(scCommand.ExecuteScalar())
            End Using
        End Using
    End Function

    <Fact>
    Public Sub SetDownUploadsTheFinishedMovementAndRemovesItLocally()
        Using siServer As New StandIn()
            ' The connection string is saved into the settings before the program starts, so the
            ' program uses it from the start.
            Using ahApp As New AppHost(Sub(s) s.CleartextConnectionString = ConnectionString(siServer.Port))
                MoveOnce(ahApp, "E2801160600002084A3F1C2D")
                AppHost.WaitFor(Function() siServer.Rows().Length = 1)
                Dim strRow As String = siServer.Rows()(0)
                Assert.StartsWith("RFID=E2801160600002084A3F1C2D;STARTDATE=" & Date.UtcNow.ToString("yyyy-MM-dd"), strRow)
                Assert.Contains(";STARTLOCATION=R01A1;STARTHEIGHT=1.5;ENDDATE=", strRow)
                Assert.EndsWith(";ENDLOCATION=R09Z9;ENDHEIGHT=0.25;PROCESSEDDATE=NULL", strRow)
                ' The local row disappears only after the server has the row.
                AppHost.WaitFor(Function() LocalRows(ahApp) = 0)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AFailedUploadIsLoggedAndKeepsTheRowUntilTheNextStart()
        Dim strHome As String
        Dim intPort As Integer
        Using siFirst As New StandIn()
            intPort = siFirst.Port
            Using ahApp As New AppHost(Sub(s) s.CleartextConnectionString = ConnectionString(intPort))
                strHome = ahApp.DataHome
                MoveOnce(ahApp, "TAG-SENT")
                ' Waiting for the first upload to finish leaves a pooled connection to the first
                ' server open.
                AppHost.WaitFor(Function() LocalRows(ahApp) = 0)
                ' The server goes away under the client's pooled connection.
                siFirst.Dispose()
                ' This movement's upload fails because the server is gone.
                MoveOnce(ahApp, "TAG-KEPT")
                Dim fnLog As Func(Of String) = Function() File.ReadAllText(Path.Combine(strHome, "DalraDor", "application.log"))
                AppHost.WaitFor(Function() fnLog().Contains("Upload threw an error."))
                ' The whole report is logged, though the SqlException's inner exception was never thrown.
                Assert.Contains("Exception type: SqlException", fnLog())
                Assert.DoesNotContain("NullReferenceException", fnLog())
                ' The failed movement stays in the local store.
                Assert.Equal(1, LocalRows(ahApp))
            End Using
        End Using

        ' A new start is a new process, with none of the client's memory of the failed server.
        Data.SqlClient.SqlConnection.ClearAllPools()
        ' Same port as before, so the connection string saved in the settings still reaches this
        ' server.
        Using siServer As New StandIn(intPort)
            ' No settings action is given: the new start reuses the first run's data home, and
            ' with it its settings and local store.
            Using ahApp As New AppHost(strDataHome:=strHome)
                ' The row kept from the failed upload is sent after the restart, without any new
                ' movement.
                AppHost.WaitFor(Function() siServer.Rows().Length = 1)
                Assert.StartsWith("RFID=TAG-KEPT;", siServer.Rows()(0))
                AppHost.WaitFor(Function() LocalRows(ahApp) = 0)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TestConnectionChecksEachFieldAndReportsTheServersAnswer()
        Using siServer As New StandIn()
            Using ahApp As New AppHost()
                Dim frmConfig As frmConfiguration = ahApp.OpenSettingsPage(Of frmConfiguration)(Function(m) m.mnuSettingsConfig)
                ' Posted rather than invoked, because the click opens a modal message box that
                ' would block Invoke. Answer closes the box and returns its text.
                Dim fnTest As Func(Of String) = Function()
                                                    AppHost.PostUi(frmConfig, Sub()
                                                                                  frmConfig.tcTabs.SelectedTab = frmConfig.tpDatabase
                                                                                  frmConfig.butTest.PerformClick()
                                                                              End Sub)
                                                    Return AppHost.Answer("Test Connection", DialogResult.OK)
                                                End Function
                ' Index 1 is the mode that needs a login and password; the later database-list
                ' test sets 0 so that neither is needed.
                AppHost.OnUi(frmConfig, Sub() frmConfig.cmbAuthentication.SelectedIndex = 1)

                ' The fields are checked one at a time, in order, and the first empty one gets
                ' focus, as the ActiveControl checks show.
                Assert.Equal("Please select a server.", fnTest())
                Assert.Same(frmConfig.cmbServer, AppHost.OnUi(frmConfig, Function() frmConfig.ActiveControl))
                AppHost.OnUi(frmConfig, Sub() frmConfig.cmbServer.Text = "127.0.0.1," & siServer.Port)
                Assert.Equal("Please enter a username.", fnTest())
                AppHost.OnUi(frmConfig, Sub() frmConfig.txtUsername.Text = USER)
                Assert.Equal("Please enter a password.", fnTest())
                Assert.Same(frmConfig.txtPassword, AppHost.OnUi(frmConfig, Function() frmConfig.ActiveControl))
                AppHost.OnUi(frmConfig, Sub() frmConfig.txtPassword.Text = "wrong")
                Assert.Equal("Please select a data store.", fnTest())
                AppHost.OnUi(frmConfig, Sub() frmConfig.cmbDatastore.Text = "Tracking")

                ' A refused login reaches the user with the server's own words.
                Assert.StartsWith("Login failed for user '" & USER & "'.", fnTest())
                AppHost.OnUi(frmConfig, Sub() frmConfig.txtPassword.Text = PASSWORD)
                ' Correct credentials and an existing database give the success text.
                Assert.Equal("Connection successful!", fnTest())
                AppHost.OnUi(frmConfig, Sub() frmConfig.cmbDatastore.Text = "Elsewhere")
                ' An unknown database name reaches the user as the server's own message.
                Assert.Contains("Cannot open database ""Elsewhere""", fnTest())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseListShowsTheServersDatabasesAndServerDiscoveryStaysEmpty()
        Using siServer As New StandIn()
            Using ahApp As New AppHost()
                Dim frmConfig As frmConfiguration = ahApp.OpenSettingsPage(Of frmConfiguration)(Function(m) m.mnuSettingsConfig)
                Dim astrItems() As String = AppHost.OnUi(frmConfig, Function()
                                                                        frmConfig.tcTabs.SelectedTab = frmConfig.tpDatabase
                                                                        frmConfig.cmbAuthentication.SelectedIndex = 1
                                                                        frmConfig.cmbServer.Text = "127.0.0.1," & siServer.Port
                                                                        frmConfig.txtUsername.Text = USER
                                                                        frmConfig.txtPassword.Text = PASSWORD
                                                                        ' Opening the data store drop-down asks the server
                                                                        ' for its databases. Opening the server drop-down
                                                                        ' tries to discover servers.
                                                                        AppHost.Raise(frmConfig.cmbDatastore, "OnDropDown", EventArgs.Empty)
                                                                        AppHost.Raise(frmConfig.cmbServer, "OnDropDown", EventArgs.Empty)
                                                                        Return frmConfig.cmbDatastore.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
                                                                    End Function)
                ' Exactly the two databases the server holds, in this order.
                Assert.Equal({"master", "Tracking"}, astrItems)
                ' Mono has no server enumeration; the error is caught and the list stays empty.
                Assert.Equal(0, AppHost.OnUi(frmConfig, Function() frmConfig.cmbServer.Items.Count))

                ' Windows authentication needs no login or password: the list is asked for at once.
                Dim tlListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                tlListener.Start()
                Try
                    ' Accept is started before the drop-down opens so the connection attempt is
                    ' caught; the accepted client is closed at once.
                    Dim tAccept As Task(Of Net.Sockets.TcpClient) = tlListener.AcceptTcpClientAsync()
                    tAccept.ContinueWith(Sub(t) t.Result.Close())
                    AppHost.OnUi(frmConfig, Sub()
                                                frmConfig.cmbAuthentication.SelectedIndex = 0
                                                frmConfig.txtUsername.Text = ""
                                                frmConfig.txtPassword.Text = ""
                                                frmConfig.cmbServer.Text = "127.0.0.1," & DirectCast(tlListener.LocalEndpoint, Net.IPEndPoint).Port
                                                AppHost.Raise(frmConfig.cmbDatastore, "OnDropDown", EventArgs.Empty)
                                            End Sub)
                    ' Checked right after the blocking call on the window's thread, so a completed
                    ' accept shows the list was asked for while the login and password were empty.
                    Assert.True(tAccept.IsCompleted)
                Finally
                    ' Stopped in Finally so the port is freed even when the assertion fails.
                    tlListener.Stop()
                End Try
            End Using
        End Using
    End Sub
End Class
