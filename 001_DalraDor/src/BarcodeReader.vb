Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing

''' <summary>
''' Base for all readers. Subclasses feed raw bytes to DataReceived and call OnDeviceDisconnected,
''' and this class turns the text into Capture events.
''' </summary>
Public MustInherit Class BarcodeReader
  Implements IBarcodeReader, IDisposable

#Region "Private Constants"
  ''' <summary>
  ''' Sensor size used to map pixel coordinates to the range -1..1 (x 0 becomes -1, 640 becomes 0,
  ''' 1280 becomes 1).
  ''' </summary>
  Private Const RESOLUTION_X As Integer = 1280
  Private Const RESOLUTION_Y As Integer = 1022
#End Region

#Region "Private Member Variables"
  Private m_blnDisposed As Boolean
#End Region

#Region "Events"
  Public Event DeviceDisconnected(ByVal sender As Object, ByVal e As EventArgs) Implements IBarcodeReader.DeviceDisconnected
  Public Event Capture(ByVal sender As Object, ByVal e As CaptureEventArgs) Implements IBarcodeReader.Capture
#End Region
  Private m_sbBuffer As New StringBuilder
  Private m_sngCenterX As Single = 0
  Private m_sngCenterY As Single = 0
  Private m_crExtract As New Regex("([^,]+),\[\((\d+),(\d+)\)\((\d+),(\d+)\)\((\d+),(\d+)\)\((\d+),(\d+)\)\]", RegexOptions.Compiled)

  Public Property CenterX() As Single Implements IBarcodeReader.CenterX
    Get
      ' The same lock guards the buffer in DataReceived, so a center change never lands in the
      ' middle of parsing.
      SyncLock Me
        Return m_sngCenterX
      End SyncLock
    End Get
    Set(ByVal sngX As Single)
      SyncLock Me
        m_sngCenterX = sngX
      End SyncLock
    End Set
  End Property

  Public Property CenterY() As Single Implements IBarcodeReader.CenterY
    Get
      SyncLock Me
        Return m_sngCenterY
      End SyncLock
    End Get
    Set(ByVal sngY As Single)
      SyncLock Me
        m_sngCenterY = sngY
      End SyncLock
    End Set
  End Property

#Region "Public Abstract Methods"
  Public MustOverride Sub Open() Implements IBarcodeReader.Open
  Public MustOverride Sub Close() Implements IBarcodeReader.Close
#End Region

#Region "Protected Methods"
  Protected Sub OnDeviceDisconnected()
    RaiseEvent DeviceDisconnected(Me, EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' May be called from reader threads. The lock serializes buffer access, and Capture is raised on
  ''' the caller's thread while the lock is held.
  ''' </summary>
  Protected Sub DataReceived(ByVal abytData() As Byte, ByVal intOffset As Integer, ByVal intLength As Integer)
    Dim intEndCharacter As Integer
    Dim strBarcode As String = Nothing

    SyncLock Me
      ' ASCII decoding turns any byte above 127 into '?'.
      Dim strData As String = Encoding.ASCII.GetString(abytData, intOffset, intLength)

      Log.LogTrace("Received data: """ & ReplaceNonPrintableChars(strData) & """")

      '
      'Add the incoming data to the buffer
      '
      m_sbBuffer.Append(strData)

      '
      'Loop through the buffer extracting barcodes;
      'for now, we'll rely on the terminating character to
      'indicate the end of the barcode
      '
      Do
        'Get the current buffer
        strData = m_sbBuffer.ToString()

        'Find the end of the barcode
        intEndCharacter = strData.IndexOf(vbCr)

        'If there's no end of barcode, return
        If intEndCharacter < 0 Then
          ' An incomplete tail stays in the buffer until a later call brings its CR.
          Exit Do
        End If

        'Extract the barcode
        strBarcode = strData.Substring(0, intEndCharacter)

        'Clear the barcode data from the buffer
        m_sbBuffer.Remove(0, intEndCharacter + 1)

        'Dispatch the barcode if not empty
        If (String.IsNullOrEmpty(strBarcode) = False) Then
          ' Consecutive CRs give empty segments, which are skipped here.
          Log.LogTrace("Processing barcode: " & ReplaceNonPrintableChars(strBarcode))
          ProcessAcquisition(strBarcode)
        End If
      Loop
    End SyncLock
  End Sub
#End Region

#Region "Private Methods"

  ''' <summary>
  ''' Characters below space are shown as {0xNN} so the log stays on one line, for example CR
  ''' becomes {0x0D}.
  ''' </summary>
  Private Function ReplaceNonPrintableChars(strInput As String) As String
    Dim sbOutput As New StringBuilder(strInput.Length)
    For Each cInput As Char In strInput
      If cInput < " " Then
        sbOutput.Append("{0x" & Asc(cInput).ToString("X2") & "}")
      Else
        sbOutput.Append(cInput)
      End If
    Next
    Return sbOutput.ToString()
  End Function

  ''' <summary>
  ''' Process a barcode acquisition
  ''' </summary>
  ''' <param name="strData">The acquisition data</param>
  ''' <remarks></remarks>
  Private Sub ProcessAcquisition(ByVal strData As String)
    ' The expected input is "code,[(x,y)(x,y)...]" with entries separated by ";". One bad entry is
    ' skipped and the rest are still reported.
    Dim astrBarcodes() As String
    Dim astrLine() As String
    Dim strLocation As String
    Dim astrLocations() As String
    Dim astrPoint() As String
    Dim bdBarcode As BarcodeData
    Dim lstBarcodes As New List(Of BarcodeData)
    Dim lstPoints As New List(Of PointF)
    Dim intX As Integer
    Dim intY As Integer
    Dim ptCenter As PointF
    Dim sngXAvg As Single
    Dim sngYAvg As Single

    Log.LogTrace("Barcode data received: " & strData)

    '
    'Split the data into a series of barcodes
    '
    astrBarcodes = strData.Split(";")

    Log.LogTrace("Barcode data received: " & astrBarcodes.Length & " barcodes scanned")

    '
    'Process each barcode
    '
    For Each strLine As String In astrBarcodes
      '
      'Split the code and location data
      '
      astrLine = strLine.Split({","c}, 2)

      '
      'Parse the code location data extracting the locations
      '
      Try
        ' Only the first comma separates code from location, so code text must not contain a
        ' comma. Substring drops "[(" and ")]": "[(1,2)(3,4)]" becomes "1,2)(3,4", which splits
        ' into "1,2" and "3,4".
        If (astrLine.Length = 2) AndAlso (astrLine(1).Length > 4) Then
          astrLocations = astrLine(1).Substring(2, astrLine(1).Length - 4).Split({")("}, StringSplitOptions.None)

          'Initialize to zero
          sngXAvg = 0
          sngYAvg = 0
          ' The list is reused for each barcode, so it must be cleared before the next one is
          ' collected.
          lstPoints.Clear()
          '
          'Now extract each individual location
          '
          For Each strLocation In astrLocations
            '
            'Split the location into X and Y coordinates
            '
            astrPoint = strLocation.Split({","c}, 2)

            '
            'Extract the coordinates
            '
            intX = Integer.Parse(astrPoint(0))
            ' A missing or non-numeric coordinate throws here, and the Catch below discards only
            ' this barcode.
            intY = Integer.Parse(astrPoint(1))

            '
            'Accumlate X,Y location
            '
            sngXAvg += intX
            sngYAvg += intY

            'Add to the list of all locations
            lstPoints.Add(New PointF(CSng(intX / (RESOLUTION_X / 2) - 1), CSng(intY / (RESOLUTION_Y / 2) - 1)))
          Next

          'Compute center point
          sngXAvg /= astrLocations.Count
          ' Split always returns at least one element, so the count is never zero.
          sngYAvg /= astrLocations.Count
          ' Average of the corners, normalized. For example, corners spanning 320..960 and
          ' 255..767 average to (640, 511), which maps to (0, 0).
          ptCenter = New PointF(CSng(sngXAvg / (RESOLUTION_X / 2) - 1), CSng(sngYAvg / (RESOLUTION_Y / 2) - 1))

          'Add to the list of detections
          bdBarcode = New BarcodeData(astrLine(0), lstPoints.ToArray(), ptCenter)
          lstBarcodes.Add(bdBarcode)

          Log.LogTrace("Barcode decoded: " & bdBarcode.ToString())
        Else
          Log.LogWarning("Invalid barcode data received; barcode discarded")
        End If
      Catch ex As Exception
        ' Logging here lets the loop carry on with the remaining entries.
        Log.LogException("Error decoding barcode data", ex)
      End Try
    Next

    'If we decoded at least one barcode, send the list
    If (lstBarcodes.Count > 0) Then
      'Capture occurred
      BarcodesCaptured(lstBarcodes.ToArray())
    End If

  End Sub

  ''' <summary>
  ''' Process captured Barcodes.
  ''' </summary>
  ''' <param name="abdBarcodes">Array of data to send for the captured photos.</param>
  ''' <remarks>Getting the photo for each barcode will not work, as cameras will not normally operate.</remarks>
  Private Sub BarcodesCaptured(ByVal abdBarcodes() As BarcodeData)
    ' Picks the barcode nearest the configured center. If none is nearer than the starting bound,
    ' CenterBarcode is Nothing. On equal distances the first one is kept.
    Dim bdBarcode As BarcodeData
    Dim sngCenterX As Single
    Dim sngCenterY As Single
    Dim dblDistance As Double
    ' Normalized positions inside the frame are at most about 2.83 apart, so this bound admits any
    ' barcode in view.
    Dim sngDistance As Single = 100.0!
    Dim bdCenterBarcode As BarcodeData = Nothing

    'Fetch the center coordinates
    SyncLock Me
      ' The center is read once under the lock so X and Y belong to the same setting for the whole
      ' search.
      sngCenterX = m_sngCenterX
      sngCenterY = m_sngCenterY
    End SyncLock

    'Loop through barcodes to find the one closest to center
    For Each bdBarcode In abdBarcodes
      'Calculate the distance from the center
      dblDistance = (Math.Sqrt(((bdBarcode.Center.X - sngCenterX) * (bdBarcode.Center.X - sngCenterX)) + _
                               ((bdBarcode.Center.Y - sngCenterY) * (bdBarcode.Center.Y - sngCenterY))))

      'If it's closer than what we have so far take it
      If dblDistance < sngDistance Then
        sngDistance = dblDistance
        bdCenterBarcode = bdBarcode
      End If
    Next

    'Signal the event
    RaiseEvent Capture(Me, New CaptureEventArgs(abdBarcodes, bdCenterBarcode, sngCenterX, sngCenterY))
  End Sub

#End Region

#Region "IDisposable Implementation"
  ''' <summary>
  ''' Close runs only on explicit Dispose, and the flag makes further calls do nothing.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If m_blnDisposed = False Then
      '
      'Place code here that cleans the object up - do not reference local objects that
      'have no references outside the scope of this function/sub
      '

      'Check whether this is called by Dispose or the garbage collector
      If disposing = True Then
        '
        'Dispose is being called by the programmer/user
        '
        Close()
        '
        'Place code here that cannot be run by the garbage collector, such as calling
        'other functions that may reference other objects that may no longer be valid.
        '
      End If
    End If

    'Set the flag which indicates that the member has been disposed of
    m_blnDisposed = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    'This object is being explicitly disposed, so the garbage collector should not
    'call the destructor
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
