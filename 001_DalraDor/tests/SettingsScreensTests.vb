''' <summary>
''' The screens under the Settings menu: Configuration (devices, log level, stillage names, log
''' file) and the height, barcode and RFID calibrations, on the emulator devices.
''' </summary>
Public Class SettingsScreensTests

    ''' <summary>Moves the analog emulator's slider, as a drag to that position does.</summary>
    Public Shared Sub SetVoltage(intTenthsOfVolt As Integer)
        ' Value is in tenths of a volt, so SetVoltage(80) makes the meters read 8. Setting
        ' TrackBar.Value alone does not raise Scroll, so OnScroll is raised by hand to run the
        ' form's scroll handler. Both steps run in one UI call so the handler sees the new value.
        Dim frmAnalog As frmAnalogInputEmulator = AppHost.OpenForm(Of frmAnalogInputEmulator)()
        AppHost.OnUi(frmAnalog, Sub()
                                    frmAnalog.tbVoltage.Value = intTenthsOfVolt
                                    AppHost.Raise(frmAnalog.tbVoltage, "OnScroll", EventArgs.Empty)
                                End Sub)
    End Sub

    Private Shared Function LogText(ahApp As AppHost) As String
        ' FileShare.ReadWrite lets this read succeed while the application still has the log open
        ' for writing. A plain File.ReadAllText asks for stricter sharing and can fail then.
        Using srLog As New StreamReader(New FileStream(Path.Combine(ahApp.DataHome, "DalraDor", "application.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return srLog.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub ConfigurationShowsTheSettingsAndOkSavesThemAndReopensOnlyChangedDevices()
        ' The lambda sets the settings the application starts with: both readers on their
        ' emulators, and the barcode reader at a loopback address.
        Using ahApp As New AppHost(Sub(s)
                                       s.RfidDeviceType = clsSettings.RfidDeviceTypeEnum.Emulator
                                       s.BarcodeReaderDeviceType = clsSettings.BarcodeReaderDeviceTypeEnum.Emulator
                                       s.BarcodeReaderNetworkAddress = "127.0.0.1"
                                   End Sub)
            AppHost.WaitFor(Function() DeviceManager.RfidDevice IsNot Nothing AndAlso DeviceManager.BarcodeDevice IsNot Nothing)
            Dim brBarcode As IBarcodeReader = DeviceManager.BarcodeDevice

            ' Cancel discards the edits.
            Dim frmConfig As frmConfiguration = ahApp.OpenSettingsPage(Of frmConfiguration)(Function(m) m.mnuSettingsConfig)
            ' The edit and the Cancel click run in one UI call, in that order, so Cancel sees the
            ' changed combo box.
            AppHost.OnUi(frmConfig, Sub()
                                        frmConfig.cbBarcodeDevice.Text = "None"
                                        frmConfig.butCancel.PerformClick()
                                    End Sub)
            ' Closing may finish after the click returns, so the test waits for the form to be
            ' gone before it reads the in-memory Settings.
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmConfiguration)() Is Nothing)
            Assert.Equal(clsSettings.BarcodeReaderDeviceTypeEnum.Emulator, Settings.BarcodeReaderDeviceType)

            frmConfig = ahApp.OpenSettingsPage(Of frmConfiguration)(Function(m) m.mnuSettingsConfig)
            ' The reopened page shows the unchanged settings. The last two values, "None" for the
            ' height device and "Info" for the log level, come from this fresh configuration.
            Assert.Equal({"Emulator", "Emulator", "127.0.0.1", "None", "Info"},
                         AppHost.OnUi(frmConfig, Function() {frmConfig.cbRfidDeviceType.Text, frmConfig.cbBarcodeDevice.Text, frmConfig.txtBarcodeNetworkAddress.Text, frmConfig.cbHeightMeasureDevice.Text, frmConfig.cbLogLevel.Text}))
            AppHost.OnUi(frmConfig, Sub()
                                        frmConfig.cbRfidDeviceType.Text = "None"
                                        frmConfig.cbHeightMeasureDevice.Text = "Emulator"
                                        frmConfig.cbLogLevel.Text = "Trace"
                                        frmConfig.butOk.PerformClick()
                                    End Sub)

            ' The RFID emulator window closing and the analog emulator window opening show that
            ' each changed device was closed or opened.
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmRfidEmulator)() Is Nothing AndAlso AppHost.OpenForm(Of frmAnalogInputEmulator)() IsNot Nothing)
            AppHost.WaitFor(Function() DeviceManager.AnalogDevice IsNot Nothing)
            Assert.Null(DeviceManager.RfidDevice)
            ' The barcode settings did not change, so that reader was not reopened.
            Assert.Same(brBarcode, DeviceManager.BarcodeDevice)
            ' LoadSettings reads the stored file, so these asserts prove the values were saved and
            ' not only held in memory.
            Dim sSaved As clsSettings = clsSettings.LoadSettings()
            Assert.Equal(clsSettings.RfidDeviceTypeEnum.None, sSaved.RfidDeviceType)
            Assert.Equal(clsSettings.HeightMeasureDeviceTypeEnum.Emulator, sSaved.HeightMeasureDevice)
            Assert.Equal(Log.LogLevel.Trace, sSaved.LogLevel)
            ' The Trace level is in force at once.
            AppHost.WaitFor(Function() LogText(ahApp).Contains("Resetting analog input device"))
        End Using
    End Sub

    <Fact>
    Public Sub TheLogLevelFiltersWhatIsWritten()
        ' UseFreshDataHome gives an empty data directory, so no earlier test's lines reach this
        ' log. No AppHost is started; Log takes its level straight from the shared Settings
        ' assigned next.
        AppHost.UseFreshDataHome()
        ' At Warning, the Info and Trace calls below are dropped, and the warning and the
        ' exception are written.
        Settings = New clsSettings With {.LogLevel = Log.LogLevel.Warning}
        Try
            Log.LogInfo("info-line")
            Log.LogTrace("trace-line")
            Log.LogWarning("warning-line")
            ' The exception is thrown and caught so LogException gets a real thrown exception,
            ' whose message shows up as "Message: boom".
            Try
                Throw New InvalidOperationException("boom")
            Catch ex As InvalidOperationException
                Log.LogException("exception-line", ex)
            End Try
            ' None silences even LogException, which is why "silent-line" must be missing.
            Settings.LogLevel = Log.LogLevel.None
            Log.LogException("silent-line")
        Finally
            ' Settings is shared by the whole process. The Finally puts it back to Nothing so
            ' later tests do not inherit the Warning or None level, even if a log call throws.
            Settings = Nothing
        End Try
        ' The log is read only after logging is finished and Settings has been reset.
        Dim strLog As String = File.ReadAllText(Path.Combine(clsSettings.SettingsPath, "application.log"))
        Assert.DoesNotContain("info-line", strLog)
        Assert.DoesNotContain("trace-line", strLog)
        Assert.DoesNotContain("silent-line", strLog)
        Assert.Contains("Warning", strLog)
        Assert.Contains("warning-line", strLog)
        Assert.Contains("Message: boom", strLog)
    End Sub

    Private Shared Function Import(ahApp As AppHost, strCsv As String) As String
        ' The "N" format gives a fresh name for every call, so no import reads another's file.
        ' With strCsv Nothing no file is written, and the page is pointed at a path that does not
        ' exist.
        Dim strFile As String = Path.Combine(ahApp.DataHome, Guid.NewGuid().ToString("N") & ".csv")
        If strCsv IsNot Nothing Then File.WriteAllText(strFile, strCsv)
        Dim frmConfig As frmConfiguration = ahApp.OpenSettingsPage(Of frmConfiguration)(Function(m) m.mnuSettingsConfig)
        ' Tab selection, import, reading the result label and Cancel all run in one UI call. The
        ' label is read before Cancel closes the form.
        Dim strResult As String = AppHost.OnUi(frmConfig, Function()
                                                             frmConfig.tcTabs.SelectedTab = frmConfig.tpStillageName
                                                             frmConfig.txtNameCsv.Text = strFile
                                                             frmConfig.butImport.PerformClick()
                                                             Dim strText As String = frmConfig.lblNameResult.Text
                                                             frmConfig.butCancel.PerformClick()
                                                             Return strText
                                                         End Function)
        ' Waiting for the form to close lets the next Import open a new page instead of finding
        ' this one.
        AppHost.WaitFor(Function() AppHost.OpenForm(Of frmConfiguration)() Is Nothing)
        Return strResult
    End Function

    <Fact>
    Public Sub StillageNameImportStoresNormalisedNamesAndRejectsBadFilesWhole()
        Using ahApp As New AppHost()
            ' intRedraws counts OnStillageNamesChanged events. The handler is attached to the
            ' shared messenger instance and is not removed afterwards.
            Dim intRedraws As Integer
            AddHandler clsApplicationMessenger.Instance.OnStillageNamesChanged, Sub() intRedraws += 1

            ' Traced: "ab-12 cd" is found by the lookup "AB12CD", and "e2 00" by "e2-00". So both
            ' storing and lookup normalise the tag. The quoted CSV field "Rack, ""B""" reads back
            ' as Rack, "B", with its comma kept.
            Assert.Equal("Stillages imported successfully.", Import(ahApp, "RFID,Name" & vbCrLf & "ab-12 cd,Stillage 7" & vbCrLf & "e2 00,""Rack, """"B"""""""))
            ' One successful import raises the change event exactly once.
            Assert.Equal(1, intRedraws)
            Assert.Equal("Stillage 7", DataStore.GetStillageName("AB12CD"))
            Assert.Equal("Rack, ""B""", DataStore.GetStillageName("e2-00"))
            ' A tag with no stored name is shown as itself.
            Assert.Equal("FFFF", DataStore.GetStillageName("FFFF"))

            ' CONTAINER_NAME stands in where there is no Name column.
            Assert.Equal("Stillages imported successfully.", Import(ahApp, "CONTAINER_NAME,RFID" & vbCrLf & "Cage 3,AB12CD"))
            ' A second import replaces the name stored for AB12CD. Here RFID is the second column,
            ' so column order does not matter.
            Assert.Equal("Cage 3", DataStore.GetStillageName("AB12CD"))

            ' Each of these gives its message and leaves the stored names as they were.
            Assert.Contains("does not contain column ""RFID""", Import(ahApp, "TAG,Name" & vbCrLf & "AB12CD,X"))
            ' Without a Name column, and with no CONTAINER_NAME either, the import is refused.
            Assert.Contains("does not contain column ""Name""", Import(ahApp, "RFID,Label" & vbCrLf & "AB12CD,X"))
            ' The last row has one field against a two-column header, and the whole file is
            ' rejected as unparseable.
            Assert.StartsWith("Failed to read/parse CSV file.", Import(ahApp, "Name,RFID" & vbCrLf & "X,AB12CD" & vbCrLf & "Y"))
            ' A path to a file that does not exist gives the same parse-failure message.
            Assert.StartsWith("Failed to read/parse CSV file.", Import(ahApp, Nothing))
            ' Two rows that normalise to one tag fail the store, which then keeps the old list.
            Assert.StartsWith("Failed to import stillages.", Import(ahApp, "RFID,Name" & vbCrLf & "AB12CD,X" & vbCrLf & "ab-12cd,Y"))
            ' After the duplicate-tag failure the name from the second successful import is still
            ' there.
            Assert.Equal("Cage 3", DataStore.GetStillageName("AB12CD"))
            ' Still 2: only the two successful imports raised the event, and none of the five
            ' failures did.
            Assert.Equal(2, intRedraws)
        End Using
    End Sub

    <Fact>
    Public Sub CsvReaderHandlesQuotesExtraFieldsAndBlankLines()
        ' Contents: a header A,B; a row with a quoted comma and doubled quotes; a blank line; and
        ' a row with padded fields plus a third field.
        Dim strCsv As String = "A,B" & vbLf & """x, y"",""say """"hi""""""" & vbLf & vbLf & " p , q ,extra" & vbLf
        ' With True, the first line gives the column names, as the assertions show.
        Dim dtTable As DataTable = modCsv.ReadCsv(New MemoryStream(Text.Encoding.ASCII.GetBytes(strCsv)), True)
        ' The extra field in the last row adds a column named Field3. Earlier rows then read it as
        ' empty.
        Assert.Equal({"A", "B", "Field3"}, dtTable.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
        ' The blank line is skipped, so only two data rows remain.
        Assert.Equal(2, dtTable.Rows.Count)
        Assert.Equal({"x, y", "say ""hi""", ""}, dtTable.Rows(0).ItemArray.Select(Function(o) o.ToString()))
        ' Unquoted fields are trimmed: " p " reads as "p".
        Assert.Equal({"p", "q", "extra"}, dtTable.Rows(1).ItemArray.Select(Function(o) o.ToString()))

        ' A field written over two lines reads back whole.
        Dim strFile As String = Path.Combine(AppHost.UseFreshDataHome(), "names.csv")
        ' The new value holds a CRLF, a comma and quotes. WriteCsv must quote it and double its
        ' quotes for ReadCsv to rebuild it.
        dtTable.Rows(0)(1) = "two" & vbCrLf & "lines, ""quoted"""
        modCsv.WriteCsv(strFile, True, dtTable)
        Using fsFile As New FileStream(strFile, FileMode.Open, FileAccess.Read)
            Dim dtRead As DataTable = modCsv.ReadCsv(fsFile, True)
            ' Two rows, not three, show the embedded line break did not split the record.
            Assert.Equal(2, dtRead.Rows.Count)
            Assert.Equal(dtTable.Rows(0)(1), dtRead.Rows(0)(1))
        End Using
    End Sub

    <Fact>
    Public Sub DebugTabOpensTheLogFileInNotepad()
        Using ahApp As New AppHost()
            ' A notepad.exe of the test's own, first on PATH, records what it was given.
            Dim strBin As String = Path.Combine(ahApp.DataHome, "bin")
            ' The fake program writes the argument it received into this file, and the test waits
            ' for that file.
            Dim strRecord As String = Path.Combine(ahApp.DataHome, "notepad-args.txt")
            Directory.CreateDirectory(strBin)
            File.WriteAllText(Path.Combine(strBin, "notepad.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & strRecord & "'" & vbLf)
            ' chmod makes the script executable. WaitForExit makes sure that is done before the
            ' button can launch it.
            Diagnostics.Process.Start("chmod", "+x " & Path.Combine(strBin, "notepad.exe")).WaitForExit()
            Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
            ' The test's bin folder goes in front of PATH, with ':' as the separator, so its
            ' notepad.exe is found first.
            Environment.SetEnvironmentVariable("PATH", strBin & ":" & strPath)
            Try
                Dim frmConfig As frmConfiguration = ahApp.OpenSettingsPage(Of frmConfiguration)(Function(m) m.mnuSettingsConfig)
                AppHost.OnUi(frmConfig, Sub()
                                            frmConfig.tcTabs.SelectedTab = frmConfig.tpDebug
                                            frmConfig.butLogOpen.PerformClick()
                                        End Sub)
                ' The launch does not block the click, so the test waits for the script to write
                ' its record.
                AppHost.WaitFor(Function() File.Exists(strRecord))
                ' Only the first argument is recorded, so equality shows the whole log path
                ' arrived as one argument.
                Assert.Equal(Path.Combine(ahApp.DataHome, "DalraDor", "application.log"), File.ReadAllText(strRecord))
            Finally
                ' PATH is process-wide. It is restored in Finally so later tests do not run the
                ' fake.
                Environment.SetEnvironmentVariable("PATH", strPath)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HeightCalibrationWithoutADeviceShowsOnlyItsErrorPage()
        Using ahApp As New AppHost()
            ' No height device is configured here, so the wizard opens straight on its error page
            ' with Next and Back disabled.
            Dim frmCal As frmHeightCal = ahApp.OpenSettingsPage(Of frmHeightCal)(Function(m) m.mnuSettingsHeightCal)
            Assert.Equal({False, False, True}, AppHost.OnUi(frmCal, Function() {frmCal.butNext.Enabled, frmCal.butBack.Enabled, frmCal.wWizard.SelectedPage Is frmCal.wpError}))
            ' Cancel closes the error page without asking.
            AppHost.OnUi(frmCal, Sub() frmCal.butCancel.PerformClick())
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmHeightCal)() Is Nothing)
        End Using
    End Sub

    <Fact>
    Public Sub BarcodeAndRfidCalibrationWithoutAReaderCloseAndKeepTheSavedCentre()
        Using ahApp As New AppHost(Sub(s) s.BarcodeCenterX = 0.25F)
            Dim frmMainForm As frmMain = ahApp.MainForm
            ' fnClosed waits until both calibration forms are gone. It then requires exactly one
            ' visible control in the main panel, the Movements panel; Single throws if none or
            ' several are visible.
            Dim fnClosed As Action = Sub()
                                         AppHost.WaitFor(Function() AppHost.OpenForm(Of frmBarcodeCal)() Is Nothing AndAlso AppHost.OpenForm(Of frmRfidCal)() Is Nothing)
                                         Assert.Same(ahApp.Movements, AppHost.OnUi(frmMainForm, Function() frmMainForm.pnlContainer.Controls.Cast(Of Control)().Single(Function(c) c.Visible)))
                                     End Sub
            Dim frmBarcodeCal As frmBarcodeCal = ahApp.OpenSettingsPage(Of frmBarcodeCal)(Function(m) m.mnuSettingsBarcodeCal)
            AppHost.OnUi(frmBarcodeCal, Sub()
                                            ' A click on the positioning control with no reader
                                            ' present must not stop Cancel from closing the page.
                                            AppHost.Raise(frmBarcodeCal.bpBarcode, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                            frmBarcodeCal.butCancel.PerformClick()
                                        End Sub)
            fnClosed()
            frmBarcodeCal = ahApp.OpenSettingsPage(Of frmBarcodeCal)(Function(m) m.mnuSettingsBarcodeCal)
            AppHost.OnUi(frmBarcodeCal, Sub() frmBarcodeCal.butOk.PerformClick())
            fnClosed()

            Dim frmRfidCal As frmRfidCal = ahApp.OpenSettingsPage(Of frmRfidCal)(Function(m) m.mnuSettingsRfidCal)
            AppHost.OnUi(frmRfidCal, Sub()
                                         ' Moving the threshold slider with no reader is then
                                         ' cancelled. The page must still close normally.
                                         frmRfidCal.tbThreshold.Value = -45
                                         AppHost.Raise(frmRfidCal.tbThreshold, "OnScroll", EventArgs.Empty)
                                         frmRfidCal.butCancel.PerformClick()
                                     End Sub)
            fnClosed()
            Assert.Equal(0.25F, clsSettings.LoadSettings().BarcodeCenterX)
        End Using
    End Sub

    <Fact>
    Public Sub HeightCalibrationWizardSavesTheCalibrationThatTheHeightPanelThenUses()
        ' With the height emulator enabled an analog device exists, so the wizard gets past its
        ' error page. The first Next leaves the opening page.
        Using ahApp As New AppHost(Sub(s) s.HeightMeasureDevice = clsSettings.HeightMeasureDeviceTypeEnum.Emulator)
            AppHost.WaitFor(Function() DeviceManager.AnalogDevice IsNot Nothing)
            Dim frmCal As frmHeightCal = ahApp.OpenSettingsPage(Of frmHeightCal)(Function(m) m.mnuSettingsHeightCal)
            AppHost.OnUi(frmCal, Sub() frmCal.butNext.PerformClick())

            ' High point page: a live meter, and Next only while the height parses.
            SetVoltage(80)
            ' 80 tenths shows as 8 on the live meter. The reading arrives in its own time, hence
            ' the wait.
            AppHost.WaitFor(Function() AppHost.OnUi(frmCal, Function() frmCal.mMeterHigh.Value) = 8)
            ' Enabled is read in the same UI call that sets the text, so validation runs as soon
            ' as the text changes.
            Assert.False(AppHost.OnUi(frmCal, Function()
                                                  frmCal.txtHighPoint.Text = "four"
                                                  Return frmCal.butNext.Enabled
                                              End Function))
            AppHost.OnUi(frmCal, Sub()
                                     ' "4.0" parses, so Next is enabled again and moves on to the
                                     ' low point page.
                                     frmCal.txtHighPoint.Text = "4.0"
                                     frmCal.butNext.PerformClick()
                                 End Sub)

            ' Low point page, then Back and Next again.
            SetVoltage(10)
            ' 10 tenths reads as 1 on the low page meter.
            AppHost.WaitFor(Function() AppHost.OnUi(frmCal, Function() frmCal.mMeterLow.Value) = 1)
            AppHost.OnUi(frmCal, Sub()
                                     frmCal.txtLowPoint.Text = "0.5"
                                     frmCal.butBack.PerformClick()
                                 End Sub)
            ' Back returns to the high point page, wpTop.
            Assert.Same(frmCal.wpTop, AppHost.OnUi(frmCal, Function() frmCal.wWizard.SelectedPage))
            ' The voltages are set again before each Next. The low height "0.5" typed earlier is
            ' kept across Back, since it is not typed again.
            SetVoltage(80)
            AppHost.OnUi(frmCal, Sub() frmCal.butNext.PerformClick())
            SetVoltage(10)
            AppHost.OnUi(frmCal, Sub() frmCal.butNext.PerformClick())
            ' After the low point page, Next turns into Finish; the & marks its access key.
            Assert.Equal("&Finish", AppHost.OnUi(frmCal, Function() frmCal.butNext.Text))

            ' Cancel asks first; No stays.
            AppHost.PostUi(frmCal, Sub() frmCal.butCancel.PerformClick())
            ' PostUi returned at once, while the Cancel click waits on a question box titled
            ' "Calibration". Answering No leaves the wizard open, so the next click is Finish.
            AppHost.Answer("Calibration", DialogResult.No)
            AppHost.OnUi(frmCal, Sub() frmCal.butNext.PerformClick())
            AppHost.WaitFor(Function() AppHost.OpenForm(Of frmHeightCal)() Is Nothing)

            ' The string is low height, low reading, high height, high reading: 0.5 at 1 V and 4
            ' at 8 V.
            Assert.Equal("0.5,1,4,8", clsSettings.LoadSettings().HeightSensorCalibration)
            SetVoltage(40)
            ' 4.0 V lies between the points: 0.5 + (4 − 1) × (4 − 0.5) / (8 − 1) = 0.5 + 1.5 = 2,
            ' so Height becomes 2.
            AppHost.WaitFor(Function() DeviceManager.HeightCalibrated AndAlso DeviceManager.Height = 2D)
            ' The closed wizard no longer hears the sensor.
            Assert.Equal(1.0, frmCal.mMeterLow.Value)
        End Using
    End Sub

    <Fact>
    Public Sub AnalogDevicesWriteAndReadBackTheCalibrationString()
        ' The same cases run against both the emulator and the hardware class, so both share these
        ' parsing rules.
        For Each aiDevice As IAnalogInput In New IAnalogInput() {New AnalogInputEmulator(), New AnalogInputHardware()}
            aiDevice.CalibrationData = "0.5,1,4,8"
            Assert.Equal("0.5,1,4,8", aiDevice.CalibrationData)
            Assert.True(aiDevice.CalibrationValid)
            ' CalibrationFarHeight is the height of the second point, the 4 in this string.
            Assert.Equal(4D, aiDevice.CalibrationFarHeight)
            ' Readings 0.1 or less apart can't be interpolated.
            aiDevice.CalibrationData = "0.5,1,4,1.05"
            ' The string is accepted without an exception, but 1.05 − 1 = 0.05 is within 0.1, so
            ' the calibration is not valid.
            Assert.False(aiDevice.CalibrationValid)
            ' A point with a missing field is unset; an empty string clears both.
            aiDevice.CalibrationData = "0.5,1,,8"
            ' The second point lacks its height, so both of its fields are cleared, and the 8 is
            ' dropped too.
            Assert.Equal("0.5,1,,", aiDevice.CalibrationData)
            aiDevice.CalibrationData = ""
            ' An empty string clears both points, leaving four empty fields.
            Assert.Equal(",,,", aiDevice.CalibrationData)
            ' Three fields, not four, and a non-number on the next line, both throw
            ' FormatException rather than being stored.
            Assert.Throws(Of FormatException)(Sub() aiDevice.CalibrationData = "1,2,3")
            Assert.Throws(Of FormatException)(Sub() aiDevice.CalibrationData = "a,1,4,8")
        Next
    End Sub

    <Fact>
    Public Sub BarcodeCalibrationShowsScansAndAClickMovesTheCentreThatOkSavesAndCancelRestores()
        Using ahApp As New AppHost(Sub(s) s.BarcodeReaderDeviceType = clsSettings.BarcodeReaderDeviceTypeEnum.Emulator)
            AppHost.WaitFor(Function() DeviceManager.BarcodeDevice IsNot Nothing)
            Dim frmBarcode As frmBarcodeReaderEmulator = AppHost.OpenForm(Of frmBarcodeReaderEmulator)()
            AppHost.OnUi(frmBarcode, Sub()
                                         ' The emulator reports R01A1 only while it is ticked
                                         ' visible, which gives the calibration view a scan to
                                         ' show.
                                         frmBarcode.txtBarcode.Text = "R01A1"
                                         frmBarcode.cbVisible.Checked = True
                                     End Sub)

            Dim frmCal As frmBarcodeCal = ahApp.OpenSettingsPage(Of frmBarcodeCal)(Function(m) m.mnuSettingsBarcodeCal)
            ' The scans are checked through the control's private field by reflection. If the
            ' field is renamed, GetField returns Nothing and the wait fails with an exception.
            Dim fiBarcodes As Reflection.FieldInfo = GetType(ucBarcodePositioning).GetField("m_lstBarcodes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            AppHost.WaitFor(Function() DirectCast(fiBarcodes.GetValue(frmCal.bpBarcode), List(Of BarcodeData)).Any(Function(b) b.Barcode = "R01A1"))

            ' A click three quarters across and half way down is the point (0.5, 0).
            AppHost.OnUi(frmCal, Sub()
                                     ' The integer division \ moves the click at most a pixel off
                                     ' on odd sizes. The two-digit precision in the asserts
                                     ' absorbs that.
                                     Dim sz As Drawing.Size = frmCal.bpBarcode.ClientSize
                                     AppHost.Raise(frmCal.bpBarcode, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, sz.Width * 3 \ 4, sz.Height \ 2, 0))
                                 End Sub)
            ' The click moves the live device's centre at once. The positions fit x' = 2x/W − 1:
            ' 3/4 gives 0.5 and 1/2 gives 0.
            Assert.Equal(0.5F, DeviceManager.BarcodeDevice.CenterX, 2)
            Assert.Equal(0.0F, DeviceManager.BarcodeDevice.CenterY, 2)
            Assert.Equal(0.5F, Single.Parse(AppHost.OnUi(frmCal, Function() frmCal.lblCenterX.Text)), 2)
            ' The stored setting still holds 0 until OK.
            Assert.Equal(0.0F, Settings.BarcodeCenterX)
            AppHost.OnUi(frmCal, Sub() frmCal.butOk.PerformClick())
            ' OK writes the new centre to the stored settings.
            Assert.Equal(0.5F, clsSettings.LoadSettings().BarcodeCenterX, 2)

            frmCal = ahApp.OpenSettingsPage(Of frmBarcodeCal)(Function(m) m.mnuSettingsBarcodeCal)
            AppHost.OnUi(frmCal, Sub()
                                     ' A click at the corner moves the centre, but Cancel puts the
                                     ' device back to 0.5.
                                     AppHost.Raise(frmCal.bpBarcode, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                     frmCal.butCancel.PerformClick()
                                 End Sub)
            Assert.Equal(0.5F, DeviceManager.BarcodeDevice.CenterX, 2)
        End Using
    End Sub

    <Fact>
    Public Sub RfidCalibrationListsTagsAndTheSliderSetsTheThresholdThatOkSavesAndCancelRestores()
        Using ahApp As New AppHost(Sub(s) s.RfidDeviceType = clsSettings.RfidDeviceTypeEnum.Emulator)
            AppHost.WaitFor(Function() DeviceManager.RfidDevice IsNot Nothing)
            Dim frmCal As frmRfidCal = ahApp.OpenSettingsPage(Of frmRfidCal)(Function(m) m.mnuSettingsRfidCal)
            ' fnRows counts the rows in the "flpItems" panel inside tdDisplay. Before any tag is
            ' sent it already holds one.
            Dim fnRows As Func(Of Integer) = Function() AppHost.OnUi(frmCal, Function() AppHost.Find(Of FlowLayoutPanel)(frmCal.tdDisplay, "flpItems").Controls.Count)
            Assert.Equal(1, fnRows())

            Dim frmRfid As frmRfidEmulator = AppHost.OpenForm(Of frmRfidEmulator)()
            Dim fnSend As Action(Of String) = Sub(strTag) AppHost.OnUi(frmRfid, Sub()
                                                                                   frmRfid.txtTagID.Text = strTag
                                                                                   frmRfid.butSend.PerformClick()
                                                                               End Sub)
            fnSend("TAG1")
            AppHost.WaitFor(Function() fnRows() = 2)
            Dim ctlRow As Control = AppHost.OnUi(frmCal, Function() AppHost.Find(Of FlowLayoutPanel)(frmCal.tdDisplay, "flpItems").Controls(1))
            ' Sending an empty tag ID stands for no tag in range, and TAG1's row goes away.
            fnSend("")
            AppHost.WaitFor(Function() fnRows() = 1)
            ' The row of a tag gone from range is released, not just taken off the list.
            Assert.True(ctlRow.IsDisposed)

            AppHost.OnUi(frmCal, Sub()
                                     frmCal.tbThreshold.Value = -45
                                     AppHost.Raise(frmCal.tbThreshold, "OnScroll", EventArgs.Empty)
                                 End Sub)
            ' The slider sets the reader's threshold at once, before OK.
            Assert.Equal(-45, DeviceManager.RfidDevice.Threshold)
            AppHost.OnUi(frmCal, Sub() frmCal.butOk.PerformClick())
            ' OK writes the threshold to the stored settings.
            Assert.Equal(-45, clsSettings.LoadSettings().RfidThreshold)
            ' The closed page's tag list no longer hears the reader, so tags reach the Tag panel.
            fnSend("TAG2")
            ' The tag now reaches DeviceManager.Tag, which shows the closed page no longer takes
            ' the reader's tags.
            AppHost.WaitFor(Function() DeviceManager.Tag = "TAG2")

            frmCal = ahApp.OpenSettingsPage(Of frmRfidCal)(Function(m) m.mnuSettingsRfidCal)
            AppHost.OnUi(frmCal, Sub()
                                     ' The slider moves the live threshold to −70, and Cancel then
                                     ' restores the −45 saved before.
                                     frmCal.tbThreshold.Value = -70
                                     AppHost.Raise(frmCal.tbThreshold, "OnScroll", EventArgs.Empty)
                                     frmCal.butCancel.PerformClick()
                                 End Sub)
            Assert.Equal(-45, DeviceManager.RfidDevice.Threshold)
            fnSend("TAG3")
            ' After Cancel too, tags go on reaching the Tag panel.
            AppHost.WaitFor(Function() DeviceManager.Tag = "TAG3")
        End Using
    End Sub
End Class
