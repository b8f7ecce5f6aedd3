''' <summary>
''' Holds one decoded barcode, its center and its corners. Values are fixed at construction.
''' </summary>
Public Class BarcodeData

    ''' <summary>
    ''' The barcode as read.
    ''' </summary>
    Private m_strBarcode As String
    ''' <summary>
    ''' The barcode location.
    ''' </summary>
    Private m_pCenter As PointF
    ''' <summary>
    ''' The barcode corner locations.
    ''' </summary>
    Private m_apPoints() As PointF

    ''' <summary>
    ''' Returns The barcode as read.
    ''' </summary>
    Public ReadOnly Property Barcode As String
        Get
            Return m_strBarcode
        End Get
    End Property

    ''' <summary>
    ''' Returns The barcode corner locations.
    ''' </summary>
    Public ReadOnly Property Points As PointF()
        Get
            Return m_apPoints
        End Get
    End Property

    ''' <summary>
    ''' Returns The barcode location.
    ''' </summary>
    Public ReadOnly Property Center As PointF
        Get
            Return m_pCenter
        End Get
    End Property

    ''' <summary>
    ''' Creates the barcode data.
    ''' </summary>
    ''' <param name="strBarcode">The barcode read</param>
    ''' <param name="apPoints">The barcode corner locations</param>
    ''' <param name="pCenter">The barcode location</param>
    Friend Sub New(strBarcode As String, apPoints() As PointF, pCenter As PointF)
        m_strBarcode = strBarcode
        ' The array is stored as passed, not copied, so later changes to it by the caller or
        ' through Points show up here.
        m_apPoints = apPoints
        m_pCenter = pCenter
    End Sub

    ''' <summary>
    ''' Formats the barcode data for display.
    ''' </summary>
    ''' <returns>The data in readable form</returns>
    Public Overrides Function ToString() As String
        ' The points array must not be Nothing. An empty array gives "Corners=" with nothing after
        ' it. Output looks like "Barcode=X, Center=(5,6), Corners=(1,2);(3,4)".
        Dim astrCorners(m_apPoints.Length - 1) As String
        For i = 0 To m_apPoints.Length - 1
            astrCorners(i) = "(" & m_apPoints(i).X & "," & m_apPoints(i).Y & ")"
        Next
        Return "Barcode=" & m_strBarcode & ", Center=(" & m_pCenter.X & "," & m_pCenter.Y & "), Corners=" & String.Join(";", astrCorners)
    End Function

End Class
