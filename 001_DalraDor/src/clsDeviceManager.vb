''' <summary>
''' Owns the barcode, analog and RFID devices and keeps reopening them on a background thread.
''' Device fields use m_objDeviceSyncRoot and data fields use m_objDataSyncRoot, and the two locks
''' are never held together.
''' </summary>
Public Class clsDeviceManager
	Implements IDisposable

	' Flag for dispose.
	Private m_blnDisposed As Boolean

	''' <summary>
	''' All events here fire on the watchdog thread or on the device's own event thread, never on a
	''' UI thread, so Windows Forms subscribers must marshal before touching controls.
	''' </summary>
	Public Event BarcodeDeviceStatusChanged(ByVal sender As Object, ByVal e As DeviceStatusChangedEventArgs)
	Public Event AnalogDeviceStatusChanged(ByVal sender As Object, ByVal e As DeviceStatusChangedEventArgs)
	Public Event RfidDeviceStatusChanged(ByVal sender As Object, ByVal e As DeviceStatusChangedEventArgs)
	Public Event LocationUpdated(ByVal sender As Object, ByVal e As EventArgs)
	Public Event HeightUpdated(ByVal sender As Object, ByVal e As EventArgs)
	Public Event TagUpdated(ByVal sender As Object, ByVal e As EventArgs)

	' Thread for watching device connections.
	Public m_tWatchdogTimer As Threading.Timer
	Public m_tWatchdogThread As Threading.Thread

	' Flag for watchdog shutdown.
	Private m_mreExit As Threading.ManualResetEvent

	' Synchronisation for watchdog.
	Private m_areWatchdog As Threading.AutoResetEvent
	Private m_areReopenAnalog As Threading.AutoResetEvent
	Private m_areReopenBarcode As Threading.AutoResetEvent
	Private m_areReopenRfid As Threading.AutoResetEvent

	' Flag for whether we are in the watchdog timer method.
	Private m_blnInWatchdog As Boolean

	' Sync object for data.
	Private m_objDataSyncRoot As New Object

	' Device synchronisation.
	Private m_objDeviceSyncRoot As New Object
	''' <summary>
	''' Because these are WithEvents, assigning a device wires up the Handles methods below and
	''' assigning Nothing unwires them.
	''' </summary>
	Private WithEvents m_brReader As IBarcodeReader
	Private WithEvents m_aiAnalogInput As IAnalogInput
	Private WithEvents m_rrRfid As IRfidReader

	' Data.
	Private m_strLocation As String
	Private m_decHeight As Decimal
	Private m_blnHeightCalibrated As Boolean
	Private m_blnHeightValid As Boolean
	Private m_strTag As String


	''' <summary>
	''' Devices are not opened here. The watchdog thread opens them, so they are usually still
	''' Nothing when the constructor returns.
	''' </summary>
	Public Sub New()
		Log.LogInfo("Device manager starting")

		' Create synchronisation objects.
		m_mreExit = New System.Threading.ManualResetEvent(False)
		m_areWatchdog = New System.Threading.AutoResetEvent(False)
		m_areReopenAnalog = New System.Threading.AutoResetEvent(False)
		m_areReopenBarcode = New System.Threading.AutoResetEvent(False)
		m_areReopenRfid = New System.Threading.AutoResetEvent(False)

		' Start the watchdog timer.
		m_tWatchdogTimer = New System.Threading.Timer(AddressOf DoWatchdog, Nothing, TimeSpan.FromSeconds(1.0), TimeSpan.FromSeconds(5.0))

		' Start the watchdog thread.
		m_tWatchdogThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf WatchdogThread))
		m_tWatchdogThread.IsBackground = True
		m_tWatchdogThread.Name = "Device management thread"
		m_tWatchdogThread.Start()
	End Sub


	''' <summary>
	''' A manual entry is marked calibrated and valid, and the next analog reading overwrites it.
	''' </summary>
	Public Sub SetManualHeight(ByVal decHeight As Decimal)
		Log.LogTrace("Manual height entry received: " & decHeight)

		' Set the height data.
		SetHeightData(decHeight, True, True)
	End Sub


	Private Sub SetHeightData(ByVal decHeight As Decimal, ByVal blnCalibrated As Boolean, ByVal blnValid As Boolean)
		Dim blnUpdated As Boolean

		' The event is raised after the lock is released, so subscribers run without holding it.
		' It fires once even when several fields changed.
		SyncLock m_objDataSyncRoot
			If (m_decHeight <> decHeight) Then
				m_decHeight = decHeight
				blnUpdated = True
				Log.LogTrace("Height changed: " & m_decHeight)
			End If
			If (m_blnHeightCalibrated <> blnCalibrated) Then
				m_blnHeightCalibrated = blnCalibrated
				blnUpdated = True
				Log.LogTrace("Height calibration status changed: " & m_blnHeightCalibrated)
			End If
			If (m_blnHeightValid <> blnValid) Then
				m_blnHeightValid = blnValid
				blnUpdated = True
				Log.LogTrace("Height Validity changed: " & m_blnHeightValid)
			End If
		End SyncLock

		If (blnUpdated) Then RaiseEvent HeightUpdated(Me, EventArgs.Empty)
	End Sub


	Private Sub m_brReader_Capture(ByVal sender As Object, ByVal e As CaptureEventArgs) Handles m_brReader.Capture
		' Ignore if the center barcode is not detected.
		If (e.CenterBarcode Is Nothing) Then Exit Sub

		' Process the barcode.
		Log.LogInfo("Barcode read: " & e.CenterBarcode.Barcode)
		Location = e.CenterBarcode.Barcode
	End Sub


	''' <summary>
	''' Every reading from an open device counts as valid. Only a close, a disconnect or a failed
	''' open marks the height invalid.
	''' </summary>
	Private Sub m_aiAnalogInput_DistanceReceived(ByVal sender As Object, ByVal e As DistanceReceivedEventArgs) Handles m_aiAnalogInput.DistanceReceived
		' Set the height data.
		SetHeightData(e.Distance, e.Calibrated, True)
	End Sub


	Private Sub m_rrRfid_BestTagUpdated(ByVal sender As Object, ByVal e As TagEventArgs) Handles m_rrRfid.BestTagUpdated
		' A missing tag or one below the threshold clears Tag to Nothing.
		If (e.Tag Is Nothing OrElse e.AboveThreshold = False) Then
			Tag = Nothing
		Else
			Tag = e.Tag.TagID
		End If
	End Sub


	''' <summary>
	''' These return the live field without locking, and it can become Nothing at any time. Callers
	''' should copy it to a local and test that copy.
	''' </summary>
	Public ReadOnly Property AnalogDevice As IAnalogInput
		Get
			Return m_aiAnalogInput
		End Get
	End Property


	Public ReadOnly Property BarcodeDevice As IBarcodeReader
		Get
			Return m_brReader
		End Get
	End Property


	Public ReadOnly Property RfidDevice As IRfidReader
		Get
			Return m_rrRfid
		End Get
	End Property


	Public Property Location As String
		Get
			SyncLock m_objDataSyncRoot
				Return m_strLocation
			End SyncLock
		End Get
		Set(value As String)
			Dim blnUpdated As Boolean

			' Set the data.
			SyncLock m_objDataSyncRoot
				' VB string <> treats Nothing and "" as equal, so switching between them raises no
				' LocationUpdated.
				If (m_strLocation <> value) Then
					m_strLocation = value
					blnUpdated = True
					Log.LogInfo("Location updated: " & m_strLocation)
				End If
			End SyncLock

			' Update.
			If (blnUpdated) Then RaiseEvent LocationUpdated(Me, EventArgs.Empty)
		End Set
	End Property


	Public ReadOnly Property Height As Decimal
		Get
			SyncLock m_objDataSyncRoot
				Return m_decHeight
			End SyncLock
		End Get
	End Property


	Public ReadOnly Property HeightCalibrated As Boolean
		Get
			SyncLock m_objDataSyncRoot
				Return m_blnHeightCalibrated
			End SyncLock
		End Get
	End Property

	Public ReadOnly Property HeightValid As Boolean
		Get
			SyncLock m_objDataSyncRoot
				Return m_blnHeightValid
			End SyncLock
		End Get
	End Property


	Public Property Tag As String
		Get
			SyncLock m_objDataSyncRoot
				Return m_strTag
			End SyncLock
		End Get
		Set(value As String)
			Dim blnUpdated As Boolean

			' Set the data.
			SyncLock m_objDataSyncRoot
				' As with Location, a change between Nothing and "" raises no TagUpdated.
				If (m_strTag <> value) Then
					m_strTag = value
					blnUpdated = True
					Log.LogInfo("RFiD tag updated: " & m_strTag)
				End If
			End SyncLock

			' Update.
			If (blnUpdated) Then RaiseEvent TagUpdated(Me, EventArgs.Empty)
		End Set
	End Property


	''' <summary>
	''' This only signals the watchdog thread and returns at once. Several requests for one device
	''' made before it is handled cause a single reopen.
	''' </summary>
	Public Sub ReopenDevices(ByVal dbDevices As DeviceBitmap)
		Log.LogInfo("Asked to reopen devices: " & dbDevices.ToString)

		If ((dbDevices And DeviceBitmap.AnalogDevice) <> 0) Then m_areReopenAnalog.Set()
		If ((dbDevices And DeviceBitmap.BarcodeDevice) <> 0) Then m_areReopenBarcode.Set()
		If ((dbDevices And DeviceBitmap.RfidDevice) <> 0) Then m_areReopenRfid.Set()
	End Sub


	''' <summary>
	''' This runs on a thread-pool thread and does no device work itself. All opening and closing
	''' stays on the watchdog thread.
	''' </summary>
	Private Sub DoWatchdog()
		' Trigger the watchdog to run, at our back-off rate.
		m_areWatchdog.Set()
	End Sub


	Private Sub WatchdogThread()
		' Attempt to open our devices immediately.
		OpenAnalogDevice()
		' The devices are opened once at start-up without waiting for the first timer tick.
		OpenBarcodeDevice()
		OpenRfidDevice()

		' Loop until exit.
		Do While (True)
			' Pump pending messages.
			MessagePump.ProcessAll()

			' WaitAny returns the lowest signalled index, so this order gives exit priority over
			' reopen requests, and reopen requests priority over the watchdog. On the 10 ms
			' timeout it returns WaitTimeout, which matches no Case, and the loop pumps messages
			' again.
			Dim ahWaitHandles(4) As Threading.WaitHandle

			' Set up exit handles.
			ahWaitHandles(0) = m_mreExit

			' Set up reopen handles.
			ahWaitHandles(1) = m_areReopenAnalog
			ahWaitHandles(2) = m_areReopenBarcode
			ahWaitHandles(3) = m_areReopenRfid

			' Add the handle to watchdog.
			ahWaitHandles(4) = m_areWatchdog

			' Wait for one of the objects to signal.
			Select Case Threading.WaitHandle.WaitAny(ahWaitHandles, 10)
				' The devices are closed on this thread before it ends, which is what Dispose's
				' Join waits for.
				Case 0
					' Exit event.
					Log.LogTrace("Device management thread exiting")

					' Close our devices.
					CloseAnalogDevice()
					CloseBarcodeDevice()
					CloseRfidDevice()

					' Exit the loop/method.
					Exit Sub

				' The close raises a status event with False, and the following open raises True
				' only if it succeeds.
				Case 1
					' Reopen analog.
					Log.LogTrace("Resetting analog input device")

					' Close and reopen our devices.
					CloseAnalogDevice()
					OpenAnalogDevice()

				Case 2
					' Reopen barcode.
					Log.LogTrace("Resetting barcode reader device")

					' Close and reopen our devices.
					CloseBarcodeDevice()
					OpenBarcodeDevice()

				Case 3
					' Reopen RFiD.
					Log.LogTrace("Resetting RFiD reader device")

					' Close and reopen our devices.
					CloseRfidDevice()
					OpenRfidDevice()

				' The fields are read under the lock and then opened outside it. Only this thread
				' opens devices, so no second opener can race between the check and the open.
				Case 4
					Dim blnAnalogIsNothing As Boolean
					Dim blnBarcodeIsNothing As Boolean
					Dim blnRfidIsNothing As Boolean

					' Test for devices being closed.
					SyncLock m_objDeviceSyncRoot
						blnAnalogIsNothing = (m_aiAnalogInput Is Nothing)
						blnBarcodeIsNothing = (m_brReader Is Nothing)
						blnRfidIsNothing = (m_rrRfid Is Nothing)
					End SyncLock

					' Attempt to open closed devices.
					If (blnAnalogIsNothing) Then
						Log.LogTrace("Attempting to open analog input device")
						OpenAnalogDevice()
					End If
					If (blnBarcodeIsNothing) Then
						Log.LogTrace("Attempting to open barcode reader device")
						OpenBarcodeDevice()
					End If
					If (blnRfidIsNothing) Then
						Log.LogTrace("Attempting to open RFiD reader device")
						OpenRfidDevice()
					End If

					' Watchdog completed.
					Log.LogTrace("Watchdog complete")
			End Select
		Loop
	End Sub


	''' <summary>
	''' The field is assigned only after OpenDevice succeeds, so device events are handled only from
	''' then on. That is why the distance is read by hand first.
	''' </summary>
	Private Sub OpenAnalogDevice()
		Dim aiAnalog As IAnalogInput

		' Default case statement.
		aiAnalog = Nothing

		' Only open the analog device if it is not already open.
		If (m_aiAnalogInput Is Nothing) Then
			Log.LogTrace("Opening analog input device")

			' Try to create the analog input device.
			Try
				Select Case Settings.HeightMeasureDevice
					Case clsSettings.HeightMeasureDeviceTypeEnum.Emulator
						aiAnalog = New AnalogInputEmulator

					Case clsSettings.HeightMeasureDeviceTypeEnum.Hardware
						aiAnalog = New AnalogInputHardware

					' With no device configured the field stays Nothing, so every watchdog tick
					' comes back here.
					Case Else
						' No analog device to test.
						Exit Sub
				End Select

				' Set the calibration data in the device.
				aiAnalog.CalibrationData = Settings.HeightSensorCalibration

				' Get the current distance data from this device, so we have a valid value before the device opens.
				Dim decDistance As Decimal = aiAnalog.Distance
				Dim blnCalibrationValid As Boolean = aiAnalog.CalibrationValid

				' Initialise the height data.
				SetHeightData(decDistance, blnCalibrationValid, True)

				' Open the device.
				aiAnalog.OpenDevice()
				Log.LogTrace("Analog input device opened successfully")

				' Pull the device in to the global list.
				SyncLock m_objDeviceSyncRoot
					m_aiAnalogInput = aiAnalog
				End SyncLock

				' Device status changed.
				Try
					RaiseEvent AnalogDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(True))
				Catch ex As Exception
					Log.LogTraceException("Exception thrown by AnalogDeviceStatusChanged subscribers.", ex)
				End Try
			Catch ex As Exception
				Log.LogTraceException("Error opening analog input device", ex)

				' The reading taken before the open came from no device, so the height is invalid.
				SetHeightData(0.0, False, False)

				' Dispose of the object.
				If (aiAnalog IsNot Nothing AndAlso TypeOf aiAnalog Is IDisposable) Then DirectCast(aiAnalog, IDisposable).Dispose()
				aiAnalog = Nothing
			End Try
		Else
			Log.LogWarning("OpenAnalogDevice() called, but device already open")
		End If
	End Sub


	''' <summary>
	''' This runs on the device's event thread. Clearing the field lets the next watchdog tick
	''' reopen the device. The device is only disposed here, not closed.
	''' </summary>
	Private Sub m_aiAnalogInput_DeviceDisconnected(ByVal sender As Object, ByVal e As EventArgs) Handles m_aiAnalogInput.DeviceDisconnected
		' Only close the analog device if it is open.
		If (m_aiAnalogInput IsNot Nothing) Then
			Dim aiAnalog As IAnalogInput

			Log.LogWarning("Analog input device disconnected")

			' Clear the analog device variable.
			SyncLock m_objDeviceSyncRoot
				aiAnalog = m_aiAnalogInput
				m_aiAnalogInput = Nothing
			End SyncLock

			' Indicate that the device has disconnected.
			Try
				RaiseEvent AnalogDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(False))
			Catch ex As Exception
				Log.LogTraceException("Exception thrown by AnalogDeviceStatusChanged subscribers.", ex)
			End Try

			' Clear the height data.
			SetHeightData(0.0, False, False)

			' Try to dispose of the object.
			Try
				If (TypeOf aiAnalog Is IDisposable) Then
					CType(aiAnalog, IDisposable).Dispose()
				End If
				aiAnalog = Nothing
			Catch ex As Exception
				Log.LogTraceException("Exception disposing analog device.", ex)
			End Try
		End If
	End Sub


	''' <summary>
	''' Order: the field is cleared, the status event is raised, and the height is reset to 0,
	''' uncalibrated and invalid before the device is closed.
	''' </summary>
	Private Sub CloseAnalogDevice()
		' Only close the analog device if it is open.
		If (m_aiAnalogInput IsNot Nothing) Then
			Dim aiAnalog As IAnalogInput

			Log.LogInfo("Closing analog input device")

			' Clear the analog device variable.
			SyncLock m_objDeviceSyncRoot
				aiAnalog = m_aiAnalogInput
				m_aiAnalogInput = Nothing
			End SyncLock

			' Indicate that the device has disconnected.
			Try
				RaiseEvent AnalogDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(False))
			Catch ex As Exception
				Log.LogTraceException("Exception thrown by AnalogDeviceStatusChanged subscribers.", ex)
			End Try

			' Clear the height data.
			SetHeightData(0.0, False, False)

			' Try to close the object.
			Try
				aiAnalog.CloseDevice()

				' Dispose if IDisposable.
				If (TypeOf aiAnalog Is IDisposable) Then
					DirectCast(aiAnalog, IDisposable).Dispose()
				End If

				' Clear the variable.
				aiAnalog = Nothing
			Catch ex As Exception
				Log.LogTraceException("Exception closing/disposing analog device.", ex)
			End Try

			Log.LogInfo("Analog input device closed successfully")
		End If
	End Sub

	Private Sub OpenBarcodeDevice()
		Dim brReader As IBarcodeReader

		' Default state.
		brReader = Nothing

		' Only open the reader device if it is not already open.
		If (m_brReader Is Nothing) Then
			Log.LogTrace("Opening barcode reader device")

			' Try to create the barcode reader device.
			Try
				Select Case Settings.BarcodeReaderDeviceType
					Case clsSettings.BarcodeReaderDeviceTypeEnum.Emulator
						brReader = New BarcodeReaderEmulator

					Case clsSettings.BarcodeReaderDeviceTypeEnum.Network
						' A malformed address makes IPAddress.Parse throw. The error is logged,
						' and the open is retried on every tick.
						brReader = New BarcodeReaderNetwork(System.Net.IPAddress.Parse(Settings.BarcodeReaderNetworkAddress))

					Case clsSettings.BarcodeReaderDeviceTypeEnum.Serial
						brReader = New BarcodeReaderSerial(Settings.BarcodeReaderSerialPort)

					Case Else
						' No point testing the code reader.
						Exit Sub
				End Select

				' Set up the data.
				brReader.CenterX = Settings.BarcodeCenterX
				brReader.CenterY = Settings.BarcodeCenterY

				' Open the device.
				brReader.Open()
				Log.LogTrace("Barcode reader device opened successfully")

				' Pull the device in to the global list.
				SyncLock m_objDeviceSyncRoot
					m_brReader = brReader
				End SyncLock

				' Device status changed.
				Try
					RaiseEvent BarcodeDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(True))
				Catch ex As Exception
					Log.LogTraceException("Exception thrown by BarcodeDeviceStatusChanged subscribers.", ex)
				End Try
			Catch ex As Exception
				Log.LogTraceException("Error opening barcode reader device", ex)

				' Dispose of the object.
				If (brReader IsNot Nothing AndAlso TypeOf brReader Is IDisposable) Then DirectCast(brReader, IDisposable).Dispose()
				brReader = Nothing
			End Try
		Else
			Log.LogWarning("OpenBarcodeDevice() called, but device already open")
		End If
	End Sub


	Private Sub m_brReader_DeviceDisconnected(ByVal sender As Object, ByVal e As EventArgs) Handles m_brReader.DeviceDisconnected
		' Only close the reader device if it is open.
		If (m_brReader IsNot Nothing) Then
			Dim brReader As IBarcodeReader

			Log.LogWarning("Barcode reader device disconnected")

			' Clear the reader variable.
			SyncLock m_objDeviceSyncRoot
				brReader = m_brReader
				m_brReader = Nothing
			End SyncLock

			' Indicate that the device has disconnected.
			Try
				RaiseEvent BarcodeDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(False))
			Catch ex As Exception
				Log.LogTraceException("Exception thrown by BarcodeDeviceStatusChanged subscribers.", ex)
			End Try

			' Try to dispose of the object.
			Try
				If (TypeOf brReader Is IDisposable) Then
					CType(brReader, IDisposable).Dispose()
				End If
				brReader = Nothing
			Catch ex As Exception
				Log.LogTraceException("Exception disposing barcode reader device.", ex)
			End Try
		End If
	End Sub


	Private Sub CloseBarcodeDevice()
		Dim brReader As IBarcodeReader

		' Initial set-up.
		brReader = Nothing

		' Only close the reader device if it is open.
		If (m_brReader IsNot Nothing) Then
			Log.LogInfo("Closing barcode reader device")

			' Clear the reader variable.
			SyncLock m_objDeviceSyncRoot
				brReader = m_brReader
				m_brReader = Nothing
			End SyncLock

			' Indicate that the device has disconnected.
			Try
				RaiseEvent BarcodeDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(False))
			Catch ex As Exception
				Log.LogTraceException("Exception thrown by BarcodeDeviceStatusChanged subscribers.", ex)
			End Try

			' Try to close the object.
			Try
				brReader.Close()

				' Dispose if IDisposable.
				If (TypeOf brReader Is IDisposable) Then
					DirectCast(brReader, IDisposable).Dispose()
				End If

				' Clear the variable.
				brReader = Nothing
			Catch ex As Exception
				Log.LogTraceException("Exception closing/disposing barcode reader device.", ex)
			End Try

			Log.LogInfo("Barcode reader device closed successfully")
		End If
	End Sub


	Private Sub OpenRfidDevice()
		Dim rrReader As IRfidReader

		' Default case statement.
		rrReader = Nothing

		' Only open the RFiD device if it is not already open.
		If (m_rrRfid Is Nothing) Then
			Log.LogTrace("Opening RFiD reader device")

			' Try to create the Rfid input device.
			Try
				Select Case Settings.RfidDeviceType
					Case clsSettings.RfidDeviceTypeEnum.Emulator
						rrReader = New RfidEmulator
						' The threshold is set before Open in both branches.
						rrReader.Threshold = Settings.RfidThreshold
						rrReader.Open()

					Case clsSettings.RfidDeviceTypeEnum.FX7500
						rrReader = New RfidFX7500(Settings.RfidDeviceHost)
						rrReader.Threshold = Settings.RfidThreshold
						rrReader.Open()

					Case Else
						' No Rfid device to test.
						Exit Sub
				End Select
				Log.LogTrace("RFiD reader device opened successfully")

				' Pull the device in to the global list.
				SyncLock m_objDeviceSyncRoot
					m_rrRfid = rrReader
				End SyncLock

				' Device status changed.
				Try
					RaiseEvent RfidDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(True))
				Catch ex As Exception
					Log.LogTraceException("Exception thrown by RfidDeviceStatusChanged subscribers.", ex)
				End Try
			Catch ex As Exception
				Log.LogTraceException("Error opening RFiD reader device", ex)

				' Dispose of the object.
				If (rrReader IsNot Nothing AndAlso TypeOf rrReader Is IDisposable) Then DirectCast(rrReader, IDisposable).Dispose()
				rrReader = Nothing
			End Try
		Else
			Log.LogWarning("OpenRfidDevice() called, but device already open")
		End If
	End Sub


	Private Sub m_rrRfid_DeviceDisconnected(ByVal sender As Object, ByVal e As EventArgs) Handles m_rrRfid.DeviceDisconnected
		Dim rrReader As IRfidReader

		' Initial set-up.
		rrReader = Nothing

		' Only close the reader device if it is open.
		If (m_rrRfid IsNot Nothing) Then
			Log.LogWarning("RFiD reader device disconnected")

			' Clear the reader variable.
			SyncLock m_objDeviceSyncRoot
				rrReader = m_rrRfid
				m_rrRfid = Nothing
			End SyncLock

			' Indicate that the device has disconnected.
			Try
				RaiseEvent RfidDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(False))
			Catch ex As Exception
				Log.LogTraceException("Exception thrown by RfidDeviceStatusChanged subscribers.", ex)
			End Try

			' Try to dispose of the object.
			Try
				If (TypeOf rrReader Is IDisposable) Then
					CType(rrReader, IDisposable).Dispose()
				End If
				rrReader = Nothing
			Catch ex As Exception
				Log.LogTraceException("Exception disposing RFiD device.", ex)
			End Try
		End If
	End Sub


	Private Sub CloseRfidDevice()
		Dim rrReader As IRfidReader

		' Initial set-up.
		rrReader = Nothing

		' Only close the reader device if it is open.
		If (m_rrRfid IsNot Nothing) Then
			Log.LogInfo("Closing RFiD reader device")

			' Clear the reader variable.
			SyncLock m_objDeviceSyncRoot
				rrReader = m_rrRfid
				m_rrRfid = Nothing
			End SyncLock

			' Indicate that the device has disconnected.
			Try
				RaiseEvent RfidDeviceStatusChanged(Me, New DeviceStatusChangedEventArgs(False))
			Catch ex As Exception
				Log.LogTraceException("Exception thrown by RfidDeviceStatusChanged subscribers.", ex)
			End Try

			' Try to close the object.
			Try
				rrReader.Close()

				' Dispose if IDisposable.
				If (TypeOf rrReader Is IDisposable) Then
					DirectCast(rrReader, IDisposable).Dispose()
				End If

				' Clear the variable.
				rrReader = Nothing
			Catch ex As Exception
				Log.LogTraceException("Exception closing/disposing RFiD device.", ex)
			End Try

			Log.LogInfo("RFiD reader device closed successfully")
		End If
	End Sub


	''' <summary>
	''' The timer is disposed first so that no more ticks arrive, then exit is signalled, and Join
	''' waits until the thread has closed the devices. Join has no timeout, so this must not run on
	''' the watchdog thread, for example from a status event handler, or it would wait on itself.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Test for already disposed.
		If (m_blnDisposed = False) Then
			If (disposing) Then
				Log.LogTrace("Device manager closing")

				' Clean up managed resources.
				m_tWatchdogTimer.Dispose()
				m_tWatchdogTimer = Nothing

				' Trigger shutdown.
				m_mreExit.Set()

				' Close the watchdog.
				m_tWatchdogThread.Join()
				m_tWatchdogThread = Nothing
			End If
		End If

		' Prevent multiple dispose calls.
		m_blnDisposed = True
	End Sub

	''' <summary>
	''' Repeat calls do nothing because m_blnDisposed is set after the first.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class
