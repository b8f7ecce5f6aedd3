Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' The four real devices on their stand-ins, through clsDeviceManager as the program runs it:
''' the network and serial barcode readers, the FX7500 RFID reader and the DATAQ analog input, each
''' dropping and being reopened by the watchdog.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' Each call starts from a fresh data home and a new global Settings, lets the test change that
    ''' object, and only then builds the device manager. The manager therefore exists only with the
    ''' test's settings in place. Callers dispose the manager to stop it.
    ''' </summary>
    Private Shared Function StartDevices(actSettings As Action(Of clsSettings)) As clsDeviceManager
        AppHost.UseFreshDataHome()
        Settings = New clsSettings
        actSettings(Settings)
        Return New clsDeviceManager
    End Function

    ''' <summary>
    ''' Waits up to 15 seconds for the code under test to connect to the listener, and fails the
    ''' test with a message rather than hanging when nothing connects.
    ''' </summary>
    Private Shared Function Accept(tlListener As TcpListener) As TcpClient
        Dim tTask As Tasks.Task(Of TcpClient) = tlListener.AcceptTcpClientAsync()
        Assert.True(tTask.Wait(TimeSpan.FromSeconds(15)), "No connection came.")
        Return tTask.Result
    End Function

    ''' <summary>
    ''' Writes the text as ASCII and flushes. A test can call this more than once to deliver one
    ''' message in pieces, as the split barcode message below does.
    ''' </summary>
    Private Shared Sub Send(tcPeer As TcpClient, strText As String)
        Dim abytData() As Byte = Encoding.ASCII.GetBytes(strText)
        tcPeer.GetStream().Write(abytData, 0, abytData.Length)
        tcPeer.GetStream().Flush()
    End Sub

    ''' <summary>A reader fed by the test, through the base class's own parsing.</summary>
    Private Class FedReader
        Inherits BarcodeReader

        ''' <summary>
        ''' Open and Close do nothing because no port or socket lies behind this reader. Data
        ''' reaches the base class only through Feed.
        ''' </summary>
        Public Overrides Sub Open()
        End Sub

        Public Overrides Sub Close()
        End Sub

        ''' <summary>
        ''' Hands the whole text to the base class's DataReceived as one read, so a test can split a
        ''' message across several Feed calls and check how the pieces are joined.
        ''' </summary>
        Public Sub Feed(strText As String)
            Dim abytData() As Byte = Encoding.ASCII.GetBytes(strText)
            DataReceived(abytData, 0, abytData.Length)
        End Sub
    End Class

    <Fact>
    Public Sub BarcodeParsingPicksTheBarcodeNearestTheCentreAndSkipsMalformedOnes()
        AppHost.UseFreshDataHome()
        Settings = New clsSettings
        Dim lstCaptures As New List(Of CaptureEventArgs)
        Using frReader As New FedReader()
            ' Captures are collected in order, so the counts asserted below count capture events,
            ' not barcodes.
            AddHandler frReader.Capture, Sub(s, e) lstCaptures.Add(e)
            ' Each entry is a barcode and its four corner points. MID's box spans 600 to 680 by
            ' 480 to 540, so its centre is (640,510); LEFT's is (50,50).
            Dim strTwo As String = "LEFT,[(0,0)(0,100)(100,100)(100,0)];MID,[(600,480)(600,540)(680,540)(680,480)]"

            ' With the default centre, MID is reported as the centre barcode, and the capture
            ' counts both entries.
            frReader.Feed(strTwo & vbCr)
            Assert.Equal("MID", lstCaptures.Last().CenterBarcode.Barcode)
            Assert.Equal(2, lstCaptures.Last().Count)

            ' The configured centre decides, and data split across reads is joined at the CR.
            frReader.CenterX = -0.95F
            ' With the centre moved to (-0.95, -0.95), LEFT, the box at the origin, becomes the
            ' centre barcode. The assert expects its centre X, on the same scale as CenterX, to be
            ' -0.92 to two places.
            frReader.CenterY = -0.95F
            ' The first 30 characters end mid-message, and no capture is raised until a CR
            ' arrives, so the count is still one.
            frReader.Feed(strTwo.Substring(0, 30))
            Assert.Equal(1, lstCaptures.Count)
            ' The first CR completes the line as the second capture. The empty line after the
            ' second CR raises none, which the count of three further down relies on.
            frReader.Feed(strTwo.Substring(30) & vbCr & vbCr)
            Assert.Equal("LEFT", lstCaptures.Last().CenterBarcode.Barcode)
            Assert.Equal(-0.92F, lstCaptures.Last().CenterBarcode.Center.X, 2)

            ' A malformed entry is skipped and the rest reported; a line of only bad ones is not.
            frReader.Feed("BAD,[(1,x)(2,2)(3,3)(4,4)];SHORT,[];MID,[(600,480)(600,540)(680,540)(680,480)]" & vbCr)
            ' BAD has a letter in a coordinate and SHORT has no points, so both are dropped and
            ' only MID is reported, as the third capture.
            Assert.Equal({"MID"}, lstCaptures.Last().Barcodes.Select(Function(b) b.Barcode))
            ' A line with nothing but malformed entries raises no capture, so the count stays at
            ' three.
            frReader.Feed("BAD,[(1,x)(2,2)(3,3)(4,4)]" & vbCr)
            Assert.Equal(3, lstCaptures.Count)
        End Using
    End Sub

    <Fact>
    Public Sub NetworkBarcodeReaderSetsTheLocationAndIsReopenedAfterTheListenerGoes()
        Dim tlListener As New TcpListener(IPAddress.Loopback, 51236)
        tlListener.Start()
        Try
            Using dmDevices As clsDeviceManager = StartDevices(Sub(s)
                                                                   s.BarcodeReaderDeviceType = clsSettings.BarcodeReaderDeviceTypeEnum.Network
                                                                   s.BarcodeReaderNetworkAddress = "127.0.0.1"
                                                               End Sub)
                ' Only after the connection is accepted does the test expect the manager to expose
                ' the reader as BarcodeDevice.
                Dim tcPeer As TcpClient = Accept(tlListener)
                AppHost.WaitFor(Function() dmDevices.BarcodeDevice IsNot Nothing)
                ' The message is cut inside R01A1's coordinates. The reader must join both sends
                ' at the CR, skip BAD, and choose R01A1 over FAR, whose box sits at the origin, as
                ' nearest the default centre.
                Send(tcPeer, "FAR,[(0,0)(0,10)(10,10)(10,0)];BAD,[(1,x)(2,2)(3,3)(4,4)];R01A1,[(600,480)(600,")
                Send(tcPeer, "540)(680,540)(680,480)]" & vbCr)
                AppHost.WaitFor(Function() dmDevices.Location = "R01A1")

                ' The listener goes: No device; it listens again: the watchdog reconnects.
                tcPeer.Close()
                ' With the listener stopped, reconnection is refused and the manager drops the
                ' device. It stays dropped until the listener runs again and a later attempt
                ' connects.
                tlListener.Stop()
                AppHost.WaitFor(Function() dmDevices.BarcodeDevice Is Nothing)
                tlListener.Start()
                ' The old peer was closed, so the reopened reader's new connection must be
                ' accepted before anything is sent on it.
                tcPeer = Accept(tlListener)
                AppHost.WaitFor(Function() dmDevices.BarcodeDevice IsNot Nothing)
                Send(tcPeer, "R02B2,[(600,480)(600,540)(680,540)(680,480)]" & vbCr)
                AppHost.WaitFor(Function() dmDevices.Location = "R02B2")
                tcPeer.Close()
            End Using
        Finally
            ' Stops the listener even when an assert failed, so the port is free for the next test
            ' that listens on it.
            tlListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NetworkBarcodeReaderClosedByItsUserReportsNoDisconnection()
        Dim tlListener As New TcpListener(IPAddress.Loopback, 51236)
        tlListener.Start()
        Try
            ' The reader is used directly, with no device manager, so only its own
            ' DeviceDisconnected event is observed.
            Using brReader As New BarcodeReaderNetwork(IPAddress.Loopback)
                Dim intDisconnections As Integer
                Dim intCaptures As Integer
                AddHandler brReader.DeviceDisconnected, Sub(s, e) intDisconnections += 1
                ' Closed from a capture handler, while the read callback is still running.
                AddHandler brReader.Capture, Sub(s, e)
                                                 intCaptures += 1
                                                 ' Close runs inside the Capture handler, while the
                                                 ' read that raised Capture is still in progress. A
                                                 ' Close made by the reader's user must not count as
                                                 ' a disconnection.
                                                 brReader.Close()
                                             End Sub
                brReader.Open()
                Dim tcPeer As TcpClient = Accept(tlListener)
                Send(tcPeer, "R01A1,[(600,480)(600,540)(680,540)(680,480)]" & vbCr)
                AppHost.WaitFor(Function() intCaptures = 1)

                ' Opened again, then closed with a read pending.
                brReader.Open()
                ' Open after a Close makes a new connection, which is accepted so that the next
                ' Close happens with a read outstanding.
                Dim tcSecond As TcpClient = Accept(tlListener)
                brReader.Close()
                ' Gives any late callback from the abandoned read half a second to raise
                ' DeviceDisconnected before the count is checked.
                Thread.Sleep(500)
                Assert.Equal(0, intDisconnections)
                tcPeer.Close()
                tcSecond.Close()
            End Using
        Finally
            tlListener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' socat links two pseudo-terminals back to back as ttyScanner and ttyFar in the folder. Bytes
    ''' written to ttyFar come out of ttyScanner, which the reader opens as its serial port. The
    ''' function returns only once both links exist.
    ''' </summary>
    Private Shared Function StartSocat(strFolder As String) As Process
        Dim psInfo As New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0}/ttyScanner pty,raw,echo=0,link={0}/ttyFar", strFolder))
        psInfo.UseShellExecute = False
        Dim pSocat As Process = Process.Start(psInfo)
        AppHost.WaitFor(Function() File.Exists(Path.Combine(strFolder, "ttyScanner")) AndAlso File.Exists(Path.Combine(strFolder, "ttyFar")))
        Return pSocat
    End Function

    ''' <summary>
    ''' Opens the far end, writes the text as ASCII and closes it again, once for each message.
    ''' </summary>
    Private Shared Sub WriteTty(strTty As String, strText As String)
        Using fsTty As New FileStream(strTty, FileMode.Open, FileAccess.Write)
            Dim abytData() As Byte = Encoding.ASCII.GetBytes(strText)
            fsTty.Write(abytData, 0, abytData.Length)
        End Using
    End Sub

    <Fact>
    Public Sub SerialBarcodeReaderSetsTheLocationAndIsReopenedAfterTheCableGoes()
        ' A unique folder under the temp path keeps this run's links apart from any others.
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "dalrador-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Dim pSocat As Process = StartSocat(strFolder)
        Try
            Using dmDevices As clsDeviceManager = StartDevices(Sub(s)
                                                                   s.BarcodeReaderDeviceType = clsSettings.BarcodeReaderDeviceTypeEnum.Serial
                                                                   s.BarcodeReaderSerialPort = Path.Combine(strFolder, "ttyScanner")
                                                               End Sub)
                AppHost.WaitFor(Function() dmDevices.BarcodeDevice IsNot Nothing)
                WriteTty(Path.Combine(strFolder, "ttyFar"), "R03C3,[(600,480)(600,540)(680,540)(680,480)]" & vbCr)
                AppHost.WaitFor(Function() dmDevices.Location = "R03C3")

                ' Killing socat removes the pseudo-terminals, as a pulled cable would, and the
                ' manager then drops the device.
                pSocat.Kill()
                pSocat.WaitForExit()
                AppHost.WaitFor(Function() dmDevices.BarcodeDevice Is Nothing)
                ' The killed socat can leave its links behind. Deleting them makes StartSocat wait
                ' for the new pair instead of returning on stale ones.
                For Each strLink As String In {"ttyScanner", "ttyFar"}
                    File.Delete(Path.Combine(strFolder, strLink))
                Next
                pSocat = StartSocat(strFolder)
                AppHost.WaitFor(Function() dmDevices.BarcodeDevice IsNot Nothing)
                WriteTty(Path.Combine(strFolder, "ttyFar"), "R04D4,[(600,480)(600,540)(680,540)(680,480)]" & vbCr)
                AppHost.WaitFor(Function() dmDevices.Location = "R04D4")
            End Using
        Finally
            ' By this point pSocat may be the restarted process; it is killed only if still
            ' running.
            If Not pSocat.HasExited Then pSocat.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub SerialBarcodeReaderThatFailedToOpenOpensOnTheNextTry()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "dalrador-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        ' The port path does not exist yet, so the first Open must throw.
        Using brReader As New BarcodeReaderSerial(Path.Combine(strFolder, "ttyScanner"))
            Dim strLocation As String = Nothing
            AddHandler brReader.Capture, Sub(s, e) strLocation = e.CenterBarcode.Barcode
            Assert.ThrowsAny(Of Exception)(Sub() brReader.Open())
            Dim pSocat As Process = StartSocat(strFolder)
            Try
                ' The same reader object, after its failed Open, opens once the port exists and
                ' delivers a capture.
                brReader.Open()
                WriteTty(Path.Combine(strFolder, "ttyFar"), "R05E5,[(600,480)(600,540)(680,540)(680,480)]" & vbCr)
                AppHost.WaitFor(Function() strLocation = "R05E5")
            Finally
                brReader.Close()
                pSocat.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Fx7500ReaderThatFailedToConnectOrDroppedConnectsOnTheNextOpen()
        ' The FX7500 reader connects to this port on 127.0.0.1. The listener is created but not
        ' started, so the first Open has nothing to connect to.
        Dim tlListener As New TcpListener(IPAddress.Loopback, 5084)
        Using rrReader As New RfidFX7500("127.0.0.1")
            Dim intDisconnections As Integer
            AddHandler rrReader.DeviceDisconnected, Sub(s, e) intDisconnections += 1
            Assert.ThrowsAny(Of Exception)(Sub() rrReader.Open())
            ' Close follows the failed Open, and the next Open must still connect.
            rrReader.Close()
            tlListener.Start()
            Try
                rrReader.Open()
                Dim tcPeer As TcpClient = Accept(tlListener)
                ' The reader goes away, and is there again for the next Open.
                tcPeer.Close()
                ' Closing the accepted peer drops the connection, which the reader reports as
                ' exactly one DeviceDisconnected.
                AppHost.WaitFor(Function() intDisconnections = 1)
                rrReader.Open()
                ' A further Open after the drop reconnects; the new connection is accepted and
                ' closed at once.
                Accept(tlListener).Close()
            Finally
                tlListener.Stop()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Fx7500ReaderTakesTheStrongestTagAtTheThresholdDropsOldTagsAndIsReopened()
        Dim tlListener As New TcpListener(IPAddress.Loopback, 5084)
        tlListener.Start()
        Try
            Using dmDevices As clsDeviceManager = StartDevices(Sub(s)
                                                                   s.RfidDeviceType = clsSettings.RfidDeviceTypeEnum.FX7500
                                                                   s.RfidDeviceHost = "127.0.0.1"
                                                               End Sub)
                Dim tcPeer As TcpClient = Accept(tlListener)
                AppHost.WaitFor(Function() dmDevices.RfidDevice IsNot Nothing)
                ' This reference is used to set Threshold and TagTimeout. After the reconnect
                ' below, only the manager's properties are checked.
                Dim rrReader As IRfidReader = dmDevices.RfidDevice
                Dim lstFound As New List(Of String)
                ' The handler and the waits below both lock the list, because they run on
                ' different threads.
                AddHandler rrReader.TagFound, Sub(s, e)
                                                  SyncLock lstFound
                                                      lstFound.Add(e.Tag.TagID & "=" & e.AboveThreshold)
                                                  End SyncLock
                                              End Sub
                ' Ten ticks of 100 ms.
                rrReader.TagTimeout = 10

                ' A best tag below the threshold is no tag.
                Send(tcPeer, "TAG1,-70" & vbLf)
                ' Each line sent is a tag ID, a comma and a signal level, ended by LF. TAG1 at -70
                ' is reported with AboveThreshold False, and the manager's Tag stays Nothing.
                AppHost.WaitFor(Function()
                                    SyncLock lstFound
                                        Return lstFound.Contains("TAG1=False")
                                    End SyncLock
                                End Function)
                Assert.Null(dmDevices.Tag)
                ' Of TAG2 at -60 and TAG3 at -45, the stronger one, TAG3, becomes the manager's
                ' Tag.
                Send(tcPeer, "TAG2,-60" & vbLf & "TAG3,-45" & vbLf)
                AppHost.WaitFor(Function() dmDevices.Tag = "TAG3")
                ' At a threshold of -40, TAG3's -45 falls below it and Tag clears without any new
                ' read. Back at -60, TAG3 qualifies again.
                rrReader.Threshold = -40
                AppHost.WaitFor(Function() dmDevices.Tag Is Nothing)
                rrReader.Threshold = -60
                ' No lines follow this. With TagTimeout at 10 ticks of 100 ms, the tags go unread
                ' for about a second and are dropped, which the next wait expects, given an
                ' allowance of 5.
                AppHost.WaitFor(Function() dmDevices.Tag = "TAG3")

                ' Unread for the timeout, the tags are dropped.
                AppHost.WaitFor(Function() rrReader.BestTag Is Nothing AndAlso dmDevices.Tag Is Nothing, 5)

                ' Closing the peer drops the reader from the manager. The reconnect is accepted,
                ' and a tag read on the new connection reaches the manager's Tag.
                tcPeer.Close()
                AppHost.WaitFor(Function() dmDevices.RfidDevice Is Nothing)
                tcPeer = Accept(tlListener)
                AppHost.WaitFor(Function() dmDevices.RfidDevice IsNot Nothing)
                Send(tcPeer, "TAG4,-50" & vbLf)
                AppHost.WaitFor(Function() dmDevices.Tag = "TAG4")
                tcPeer.Close()
            End Using
        Finally
            tlListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub DataqInputGivesCalibratedHeightsAndIsReopenedWhenTheDeviceReturns()
        ' The DATAQ input reads from the file named by DATAQ_DEVICE_FILE. While that file does not
        ' exist, the manager has no analog device, as the asserts below show.
        Dim strDevice As String = Path.Combine(AppHost.UseFreshDataHome(), "dataq")
        Environment.SetEnvironmentVariable("DATAQ_DEVICE_FILE", strDevice)
        Try
            Using dmDevices As clsDeviceManager = StartDevices(Sub(s)
                                                                   s.HeightMeasureDevice = clsSettings.HeightMeasureDeviceTypeEnum.Hardware
                                                                   ' With this calibration, the test expects an input
                                                                   ' of 4.0 to give a height of 2 and an input of 8 to
                                                                   ' give 4, half the input in both cases.
                                                                   s.HeightSensorCalibration = "0.5,1,4,8"
                                                               End Sub)
                ' Not plugged in: no device, and no height from it.
                Thread.Sleep(1500)
                ' After 1.5 seconds with no file, there is still no device and no valid height.
                Assert.Null(dmDevices.AnalogDevice)
                Assert.False(dmDevices.HeightValid)
                ' Creating the empty file lets the device be opened; the wait is allowed 12
                ' instead of the default.
                File.WriteAllText(strDevice, "")
                AppHost.WaitFor(Function() dmDevices.AnalogDevice IsNot Nothing, 12)
                ' Each appended LF-ended line is one reading.
                File.AppendAllText(strDevice, "4.0" & vbLf)
                AppHost.WaitFor(Function() dmDevices.HeightValid AndAlso Math.Abs(dmDevices.Height - 2D) < 0.0001D)
                Assert.True(dmDevices.HeightCalibrated)
                Assert.Equal(4.0, dmDevices.AnalogDevice.Value)

                ' Unplugged: reported within the device's five-second check; back: reopened.
                File.Delete(strDevice)
                ' The deletion must be noticed by the device's periodic check, so the wait is
                ' again allowed 12. No height is valid while no device is open.
                AppHost.WaitFor(Function() dmDevices.AnalogDevice Is Nothing, 12)
                Assert.False(dmDevices.HeightValid)
                File.WriteAllText(strDevice, "")
                AppHost.WaitFor(Function() dmDevices.AnalogDevice IsNot Nothing, 12)
                File.AppendAllText(strDevice, "8" & vbLf)
                ' A reading of 8 on the reopened device gives exactly 4 under the same
                ' calibration.
                AppHost.WaitFor(Function() dmDevices.Height = 4D)
            End Using
        Finally
            ' Clears the variable so that later tests in the process do not use a device file that
            ' no longer exists.
            Environment.SetEnvironmentVariable("DATAQ_DEVICE_FILE", Nothing)
        End Try
    End Sub
End Class
