''' <summary>
''' On each timer tick while the checkbox is ticked, raises BarcodeData with the text box contents
''' followed by four fixed corners in the "code,[(x,y)...]" form the reader parses. The corners
''' average to (640,511), which, scaled against half of 1280 and 1022, gives a center of exactly
''' (0,0). The corners land near ±0.5. The nested args class only wraps that string.
''' </summary>
Public Class frmBarcodeReaderEmulator

    #Region "Events"
  Public Event BarcodeData(ByVal sender As Object, ByVal e As BarcodeDataEventArgs)
#End Region

  #Region "Construction & Destruction"
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub
#End Region

  Private Sub timTimer_Tick(sender As Object, e As EventArgs) Handles timTimer.Tick
    If cbVisible.Checked = True Then
      Dim strData As String = String.Format("{0},[(320,255)(320,767)(960,767)(960,255)]", txtBarcode.Text)
      RaiseEvent BarcodeData(Me, New BarcodeDataEventArgs(strData))
    End If
  End Sub

  Public Class BarcodeDataEventArgs
    Inherits EventArgs

#Region "Private Member Variables"
    Private m_strBarcodeData As String
#End Region

    #Region "Exposed Properties"
    Public ReadOnly Property BarcodeData() As String
      Get
        Return m_strBarcodeData
      End Get
    End Property
#End Region

    #Region "Construction"
    Friend Sub New(ByVal strBarcodeData As String)
      MyBase.New()
      m_strBarcodeData = strBarcodeData
    End Sub
#End Region

  End Class

End Class
