Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Application settings, kept as XML in Settings.xml under SettingsPath. A new instance holds the
''' defaults: no devices, log level Info and the readers' own threshold of -60.
''' </summary>
Public Class clsSettings

    Public Enum HeightMeasureDeviceTypeEnum
        None
        Emulator
        Hardware
    End Enum

    Public Enum BarcodeReaderDeviceTypeEnum
        None
        Emulator
        Network
        Serial
    End Enum

    Public Enum RfidDeviceTypeEnum
        None
        Emulator
        FX7500
    End Enum

    ' Strings start empty rather than Nothing, because the analog devices read the calibration
    ' string's Length.
    Public Property LogLevel As Log.LogLevel = Log.LogLevel.Info
    Public Property HeightMeasureDevice As HeightMeasureDeviceTypeEnum = HeightMeasureDeviceTypeEnum.None
    Public Property HeightSensorCalibration As String = String.Empty
    Public Property BarcodeReaderDeviceType As BarcodeReaderDeviceTypeEnum = BarcodeReaderDeviceTypeEnum.None
    Public Property BarcodeReaderNetworkAddress As String = String.Empty
    Public Property BarcodeReaderSerialPort As String = String.Empty
    Public Property BarcodeCenterX As Single = 0
    Public Property BarcodeCenterY As Single = 0
    Public Property RfidDeviceType As RfidDeviceTypeEnum = RfidDeviceTypeEnum.None
    Public Property RfidDeviceHost As String = String.Empty
    Public Property RfidThreshold As Integer = -60
    Public Property CleartextConnectionString As String = String.Empty

    ''' <summary>
    ''' The DalraDor folder under the per-user local application data folder, created when missing.
    ''' </summary>
    Public Shared ReadOnly Property SettingsPath As String
        Get
            Dim strPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DalraDor")
            Directory.CreateDirectory(strPath)
            Return strPath
        End Get
    End Property

    Private Shared ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(SettingsPath, "Settings.xml")
        End Get
    End Property

    ''' <summary>
    ''' Returns the defaults, and saves them, when no file has been saved yet. A file that can't be
    ''' read throws.
    ''' </summary>
    Public Shared Function LoadSettings() As clsSettings
        If Not File.Exists(SettingsFile) Then
            Dim sDefaults As New clsSettings
            sDefaults.SaveSettings()
            Return sDefaults
        End If

        Using fsFile As New FileStream(SettingsFile, FileMode.Open, FileAccess.Read)
            Return DirectCast(New XmlSerializer(GetType(clsSettings)).Deserialize(fsFile), clsSettings)
        End Using
    End Function

    Public Sub SaveSettings()
        Log.LogTrace("Saving settings")

        Using fsFile As New FileStream(SettingsFile, FileMode.Create, FileAccess.Write)
            Dim xsSerializer As New XmlSerializer(GetType(clsSettings))
            xsSerializer.Serialize(fsFile, Me)
        End Using
    End Sub
End Class
