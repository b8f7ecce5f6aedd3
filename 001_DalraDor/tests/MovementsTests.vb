Imports Mono.Data.Sqlite

''' <summary>
''' Start, the three panels on the emulators, the keypad dialogs, the movement buttons and Exit,
''' each run through the program as it starts.
''' </summary>
Public Class MovementsTests

    ''' <summary>
    ''' Passed to AppHost to adjust the settings before start. All three devices use their on-screen
    ''' emulators, so no hardware or socket is needed.
    ''' </summary>
    Private Shared Sub AllEmulators(sSettings As clsSettings)
        sSettings.HeightMeasureDevice = clsSettings.HeightMeasureDeviceTypeEnum.Emulator
        sSettings.BarcodeReaderDeviceType = clsSettings.BarcodeReaderDeviceTypeEnum.Emulator
        sSettings.RfidDeviceType = clsSettings.RfidDeviceTypeEnum.Emulator
    End Sub

    ''' <summary>
    ''' Reads the Movements table straight from the SQLite file under the data home, bypassing
    ''' DataStore. Each row comes back as RFID, start, end and Active joined with a bar, for example
    ''' TAG1|R01A2|R09Z9|False.
    ''' </summary>
    Private Shared Function MovementRows(strDataHome As String) As List(Of String)
        Dim lstRows As New List(Of String)
        Using scConnection As New SqliteConnection("Data Source=" & Path.Combine(strDataHome, "DalraDor", "DataStore.sdf"))
            scConnection.Open()
            Using scCommand As New SqliteCommand("SELECT RFID, STARTLOCATION, ENDLOCATION, Active FROM Movements", scConnection)
                Using sdrReader As SqliteDataReader = scCommand.ExecuteReader()
                    While sdrReader.Read()
                        lstRows.Add(String.Join("|", sdrReader(0), sdrReader(1), sdrReader(2), sdrReader(3)))
                    End While
                End Using
            End Using
        End Using
        Return lstRows
    End Function

    <Fact>
    Public Sub StartShowsMovementsPageAndEmulatorsAndExitEndsTheProgram()
        Using ahApp As New AppHost(AddressOf AllEmulators)
            Dim frmMainForm As frmMain = ahApp.MainForm
            ' The Movements page must be the single visible control in the container; the lookup
            ' runs on the UI thread through OnUi.
            Assert.Same(ahApp.Movements, AppHost.OnUi(frmMainForm, Function() frmMainForm.pnlContainer.Controls.Cast(Of Control)().Single(Function(c) c.Visible)))
            ' The Settings menu must hold exactly these five items, in this order and with these
            ' mnemonics.
            Assert.Equal({"&Configuration...", "&Height Calibration...", "&Barcode Calibration...", "&RFiD Calibration...", "E&xit"},
                         AppHost.OnUi(frmMainForm, Function() frmMainForm.mnuSettings.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()))
            ' Starting creates the settings file, the log and the local store in the DalraDor
            ' folder of the data home.
            For Each strFile As String In {"Settings.xml", "application.log", "DataStore.sdf"}
                Assert.True(File.Exists(Path.Combine(ahApp.DataHome, "DalraDor", strFile)), strFile)
            Next
            ' The emulator windows appear some time after start, so the test waits for all three.
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmAnalogInputEmulator)() IsNot Nothing AndAlso AppHost.OpenForm(Of frmBarcodeReaderEmulator)() IsNot Nothing AndAlso AppHost.OpenForm(Of frmRfidEmulator)() IsNot Nothing)

            ' No answers first, then Yes ends Main with every device closed.
            AppHost.PostUi(frmMainForm, Sub() frmMainForm.mnuSettingsExit.PerformClick())
            AppHost.Answer("Exit Application", DialogResult.No)
            ' Half a second after answering No, the main form must still be there.
            Threading.Thread.Sleep(500)
            Assert.NotNull(ahApp.MainForm)
            AppHost.PostUi(frmMainForm, Sub() frmMainForm.mnuSettingsExit.PerformClick())
            AppHost.Answer("Exit Application", DialogResult.Yes)
            ' After Yes, Main ends: Shutdown reports success, the device manager is cleared and
            ' the emulator windows are closed.
            Assert.True(ahApp.Shutdown())
            Assert.Null(modMain.DeviceManager)
            Assert.Null(AppHost.OpenForm(Of frmRfidEmulator)())
        End Using
    End Sub

    <Fact>
    Public Sub PanelsFollowTheEmulators()
        Using ahApp As New AppHost(AddressOf AllEmulators)
            ' The devices open some time after start, so all three are awaited before their
            ' emulators are driven.
            AppHost.WaitFor(Function() DeviceManager.AnalogDevice IsNot Nothing AndAlso DeviceManager.BarcodeDevice IsNot Nothing AndAlso DeviceManager.RfidDevice IsNot Nothing)

            Dim frmAnalog As frmAnalogInputEmulator = AppHost.OpenForm(Of frmAnalogInputEmulator)()
            ' A voltage on the analog emulator makes the height valid, but with nothing calibrated
            ' it stays uncalibrated.
            SettingsScreensTests.SetVoltage(40)
            AppHost.WaitFor(Function() DeviceManager.HeightValid)
            ' Nothing is calibrated yet, so the panel shows Uncal.
            Assert.False(DeviceManager.HeightCalibrated)

            Dim frmBarcode As frmBarcodeReaderEmulator = AppHost.OpenForm(Of frmBarcodeReaderEmulator)()
            ' Text in the barcode emulator alone sets no location, even after half a second. R01A2
            ' reaches the manager only once the Visible box is checked.
            AppHost.OnUi(frmBarcode, Sub() frmBarcode.txtBarcode.Text = "R01A2")
            Threading.Thread.Sleep(500)
            Assert.Null(DeviceManager.Location)
            AppHost.OnUi(frmBarcode, Sub() frmBarcode.cbVisible.Checked = True)
            AppHost.WaitFor(Function() DeviceManager.Location = "R01A2")

            Dim frmRfid As frmRfidEmulator = AppHost.OpenForm(Of frmRfidEmulator)()
            ' Sending a tag ID sets the manager's Tag. Sending with an empty box clears it again.
            AppHost.OnUi(frmRfid, Sub()
                                      frmRfid.txtTagID.Text = "E2801160600002084A3F1C2D"
                                      frmRfid.butSend.PerformClick()
                                  End Sub)
            AppHost.WaitFor(Function() DeviceManager.Tag = "E2801160600002084A3F1C2D")
            ' An empty box means the tag has gone.
            AppHost.OnUi(frmRfid, Sub()
                                      frmRfid.txtTagID.Text = ""
                                      frmRfid.butSend.PerformClick()
                                  End Sub)
            AppHost.WaitFor(Function() DeviceManager.Tag Is Nothing)

            ' The panels take being sized to nothing, as in a minimised window, and back.
            Dim frmPage As frmMovements = ahApp.Movements
            ' Each panel is shrunk to zero size and restored on the UI thread; the test requires
            ' that neither resize throws.
            AppHost.OnUi(frmPage, Sub()
                                      For Each ctlPanel As Control In {frmPage.hdHeight, frmPage.ldLocation, frmPage.tdTag}
                                          Dim szPanel As Drawing.Size = ctlPanel.Size
                                          ctlPanel.Size = Drawing.Size.Empty
                                          ctlPanel.Size = szPanel
                                      Next
                                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub WithNoDeviceConfiguredTheStatusRowsHaveNoDevice()
        ' Default settings configure no device, so after 1.5 seconds the manager still has none of
        ' the three.
        Using ahApp As New AppHost()
            Threading.Thread.Sleep(1500)
            Assert.Null(DeviceManager.AnalogDevice)
            Assert.Null(DeviceManager.BarcodeDevice)
            Assert.Null(DeviceManager.RfidDevice)
        End Using
    End Sub

    <Fact>
    Public Sub KeypadDialogsSetTheValueOnOkAndKeepItOnCancel()
        Using ahApp As New AppHost()
            Dim frmPage As frmMovements = ahApp.Movements

            ' Tapping a panel opens a modal keypad, so the tap is posted, and the test waits for
            ' the dialog before pressing its keys.
            AppHost.PostUi(frmPage, Sub() AppHost.Tap(frmPage.hdHeight))
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmHeight)() IsNot Nothing)
            Dim frmHt As frmHeight = AppHost.OpenForm(Of frmHeight)()
            ' Pressing 2, the decimal point, 5 and OK sets a manual height of 2.5, which the
            ' manager then treats as both calibrated and valid.
            AppHost.OnUi(frmHt, Sub()
                                    AppHost.Find(Of Button)(frmHt, "butKey2").PerformClick()
                                    AppHost.Find(Of Button)(frmHt, "butKeyDecimal").PerformClick()
                                    AppHost.Find(Of Button)(frmHt, "butKey5").PerformClick()
                                    AppHost.Find(Of Button)(frmHt, "butOk").PerformClick()
                                End Sub)
            AppHost.WaitFor(Function() DeviceManager.Height = 2.5D)
            Assert.True(DeviceManager.HeightCalibrated)
            Assert.True(DeviceManager.HeightValid)

            AppHost.PostUi(frmPage, Sub() AppHost.Tap(frmPage.ldLocation))
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmLocation)() IsNot Nothing)
            Dim frmLoc As frmLocation = AppHost.OpenForm(Of frmLocation)()
            ' R and 1 are typed, then Cancel closes the dialog and leaves the location unset.
            AppHost.OnUi(frmLoc, Sub()
                                     AppHost.Find(Of Button)(frmLoc, "butKeyR").PerformClick()
                                     AppHost.Find(Of Button)(frmLoc, "butKey1").PerformClick()
                                     AppHost.Find(Of Button)(frmLoc, "butCancel").PerformClick()
                                 End Sub)
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmLocation)() Is Nothing)
            Assert.Null(DeviceManager.Location)

            AppHost.PostUi(frmPage, Sub() AppHost.Tap(frmPage.tdTag))
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmTag)() IsNot Nothing)
            Dim frmTg As frmTag = AppHost.OpenForm(Of frmTag)()
            Dim lstEnabled As New List(Of Boolean)
            ' OK's state is recorded after each of 25 presses of A: false for 1 to 23, true at 24,
            ' false at 25. Del brings the length back to 24, which enables OK again, and OK sets a
            ' tag of 24 A's.
            AppHost.OnUi(frmTg, Sub()
                                    For intKey As Integer = 1 To 25
                                        AppHost.Find(Of Button)(frmTg, "butKeyA").PerformClick()
                                        lstEnabled.Add(AppHost.Find(Of Button)(frmTg, "butOk").Enabled)
                                    Next
                                    AppHost.Find(Of Button)(frmTg, "butKeyDel").PerformClick()
                                    lstEnabled.Add(AppHost.Find(Of Button)(frmTg, "butOk").Enabled)
                                    AppHost.Find(Of Button)(frmTg, "butOk").PerformClick()
                                End Sub)
            ' OK is enabled at exactly 24 characters.
            Assert.Equal(Enumerable.Range(1, 25).Select(Function(n) n = 24).Concat({True}), lstEnabled)
            AppHost.WaitFor(Function() DeviceManager.Tag = New String("A"c, 24))
        End Using
    End Sub

    <Fact>
    Public Sub PickUpSetDownAndCancelStoreTheMovementAndAnActiveOneSurvivesARestart()
        ' The data home is kept so that a second AppHost can start on the same store.
        Dim strHome As String
        Using ahApp As New AppHost()
            strHome = ahApp.DataHome
            Dim frmPage As frmMovements = ahApp.Movements

            ' Pick Up needs a location, a valid calibrated height and a tag, entered on the
            ' window's thread as the keypad dialogs do.
            AppHost.OnUi(frmPage, Sub()
                                      ' Location and a manual height are set here, but the tap
                                      ' starts nothing while no tag is present.
                                      DeviceManager.Location = "R01A2"
                                      DeviceManager.SetManualHeight(1.25D)
                                      AppHost.Tap(frmPage.ittPickUp)
                                  End Sub)
            Assert.False(DataStore.MovementInProgress)
            ' Once the tag is set, Pick Up becomes tappable. Set Down stays untappable because no
            ' movement is in progress.
            AppHost.OnUi(frmPage, Sub() DeviceManager.Tag = "TAG1")
            AppHost.WaitFor(Function() AppHost.OnUi(frmPage, Function() frmPage.ittPickUp.Tappable))
            Assert.False(AppHost.OnUi(frmPage, Function() frmPage.ittSetDown.Tappable))
            AppHost.OnUi(frmPage, Sub() AppHost.Tap(frmPage.ittPickUp))
            Assert.True(DataStore.MovementInProgress)

            ' Set Down at a new location ends the movement, leaving one finished row with start
            ' R01A2, end R09Z9 and Active False.
            AppHost.OnUi(frmPage, Sub()
                                      DeviceManager.Location = "R09Z9"
                                      AppHost.Tap(frmPage.ittSetDown)
                                  End Sub)
            Assert.False(DataStore.MovementInProgress)
            ' No server is set, so the finished row stays in the local store.
            Assert.Equal({"TAG1|R01A2|R09Z9|False"}, MovementRows(strHome))

            ' A movement that is started and then cancelled adds no row, so the count stays at
            ' one.
            AppHost.OnUi(frmPage, Sub() AppHost.Tap(frmPage.ittPickUp))
            AppHost.OnUi(frmPage, Sub() AppHost.Tap(frmPage.lblCancel))
            Assert.False(DataStore.MovementInProgress)
            Assert.Equal(1, MovementRows(strHome).Count)

            ' This movement is left in progress when the host is disposed.
            AppHost.OnUi(frmPage, Sub() AppHost.Tap(frmPage.ittPickUp))
        End Using

        ' Restarting on the same data home finds the movement still in progress.
        Using ahApp As New AppHost(strDataHome:=strHome)
            Assert.True(DataStore.MovementInProgress)
            ' CancelMove clears the restored movement, so the EndMove that follows has no start to
            ' finish.
            DataStore.CancelMove()
            ' An end without a start is refused and writes nothing.
            Assert.ThrowsAny(Of Exception)(Sub() DataStore.EndMove(Date.UtcNow, "R01A1", 1D))
            Assert.Equal(1, MovementRows(strHome).Count)
        End Using
    End Sub
End Class
