''' <summary>
''' Runs a four-page wizard (pages 0 to 3) that calibrates the shared analog height sensor. Load
''' takes the device from DeviceManager and shows the error page if there is none; otherwise it
''' fills both text boxes from the device's current calibration heights and opens the intro page.
''' Each Next click acts on the page being left: page 1 sends the far height and page 2 sends the
''' near height to the device, and on page 3 the device's calibration data is saved to Settings
''' before the form closes. m_intPageNum ties the buttons to SetPage, and live readings from the
''' device drive both meters.
''' </summary>
Public Class frmHeightCal
    Private WithEvents m_aiAnalogInput As IAnalogInput

    ''' <summary>
    ''' Current wizard page, 0 to 3, written only by SetPage; butNext_Click uses it to choose which
    ''' calibration call to make.
    ''' </summary>
    Private m_intPageNum As Integer

    Private Sub frmHeightCal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_aiAnalogInput = DeviceManager.AnalogDevice
        If m_aiAnalogInput Is Nothing Then
            SetError("Height sensor is currently offline. Please dock the notebook, and reload the height sensor if needed.")
            Exit Sub
        End If
        ' The text assignments fire both TextChanged handlers, which set butNext.Enabled;
        ' SetPage(0) runs afterwards so the intro page still ends with Next enabled.
        LoadCalibration()
        SetPage(0)
    End Sub


    Private Sub frmHeightCal_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Clearing the WithEvents field unhooks the handler, so the shared device stops feeding the
        ' closed form.
        m_aiAnalogInput = Nothing
    End Sub


    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        ' are we sure we want to abort the calibration?
        If wWizard.SelectedPage Is wpError OrElse MsgBox("Are you sure you want to cancel height sensor calibration?", MsgBoxStyle.YesNo, "Calibration") = MsgBoxResult.Yes Then
            ' On the error page OrElse short-circuits, so the confirmation box is skipped and the
            ' form closes at once.
            PopForm(Me)
        End If
    End Sub


    Private Sub butNext_Click(sender As System.Object, e As System.EventArgs) Handles butNext.Click
        ' is this the last page?
        If m_intPageNum >= 3 Then

            ' finish the setup, and save the configuration
            SaveCalibration()
            PopForm(Me)
        Else

            Select Case m_intPageNum
                Case 1
                    ' Decimal.Parse would throw on bad text, but Next is only enabled while the
                    ' box parses. The value reaches the device as soon as the page is left, not at
                    ' Finish. For example, "12.5" on page 1 calls CalibrateFar(12.5) and then
                    ' SetPage(2).
                    m_aiAnalogInput.CalibrateFar(Decimal.Parse(txtHighPoint.Text))
                Case 2
                    m_aiAnalogInput.CalibrateNear(Decimal.Parse(txtLowPoint.Text))
            End Select

            ' advance to the next page
            SetPage(m_intPageNum + 1)
        End If
    End Sub

    ''' <summary>
    ''' The page never drops below 0 because page 0 disables Back. Going back and pressing Next
    ''' again sends the calibration a second time.
    ''' </summary>
    Private Sub butBack_Click(sender As System.Object, e As System.EventArgs) Handles butBack.Click
        ' go back to the previous page
        SetPage(m_intPageNum - 1)
    End Sub


    Private Sub txtLowPoint_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtLowPoint.TextChanged
        ' The 0 passed as the out argument throws the parsed value away, so only whether the text
        ' parses counts.
        butNext.Enabled = Decimal.TryParse(txtLowPoint.Text, 0)
    End Sub


    Private Sub txtHighPoint_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtHighPoint.TextChanged
        butNext.Enabled = Decimal.TryParse(txtHighPoint.Text, 0)
    End Sub

    Private Sub m_aiAnalogInput_DistanceReceived(sender As Object, e As DistanceReceivedEventArgs) Handles m_aiAnalogInput.DistanceReceived
        ' Both meters get the same raw reading, so the live value shows whichever of the top or
        ' bottom pages is visible.
        mMeterHigh.Value = e.RawValue
        mMeterLow.Value = e.RawValue
    End Sub


    ''' <summary>
    ''' Values outside 0 to 3 change only m_intPageNum. Pages 1 and 2 re-check their text box on
    ''' entry so that Next matches the text already there.
    ''' </summary>
    Private Sub SetPage(intPageNum As Integer)
        ' set the current page
        m_intPageNum = intPageNum

        ' set the current page on the wizard
        ' set the allowed navigation options
        ' update the completion list
        Select Case intPageNum

            Case 0
                ' intro page
                clList.Items(0).State = CompletionListItemState.Current
                clList.Items(1).State = CompletionListItemState.Incomplete
                clList.Items(2).State = CompletionListItemState.Incomplete
                clList.Items(3).State = CompletionListItemState.Incomplete

                wWizard.SelectedPage = wpIntro
                butBack.Enabled = False
                butNext.Enabled = True
                butNext.Text = "&Next >"

            Case 1
                ' high point page
                clList.Items(0).State = CompletionListItemState.Complete
                clList.Items(1).State = CompletionListItemState.Current
                clList.Items(2).State = CompletionListItemState.Incomplete
                clList.Items(3).State = CompletionListItemState.Incomplete

                wWizard.SelectedPage = wpTop
                butBack.Enabled = True

                Dim decHeight As Decimal
                butNext.Enabled = Decimal.TryParse(txtHighPoint.Text, decHeight)
                butNext.Text = "&Next >"

            Case 2
                ' low point page
                clList.Items(0).State = CompletionListItemState.Complete
                clList.Items(1).State = CompletionListItemState.Complete
                clList.Items(2).State = CompletionListItemState.Current
                clList.Items(3).State = CompletionListItemState.Incomplete

                wWizard.SelectedPage = wpBottom
                butBack.Enabled = True

                Dim decHeight As Decimal
                butNext.Enabled = Decimal.TryParse(txtLowPoint.Text, decHeight)
                butNext.Text = "&Next >"

            Case 3
                ' completion page
                clList.Items(0).State = CompletionListItemState.Complete
                clList.Items(1).State = CompletionListItemState.Complete
                clList.Items(2).State = CompletionListItemState.Complete
                clList.Items(3).State = CompletionListItemState.Current

                wWizard.SelectedPage = wpFinish
                butBack.Enabled = True
                butNext.Enabled = True
                butNext.Text = "&Finish"

        End Select


    End Sub

    ''' <summary>
    ''' Both navigation buttons are disabled here, so Cancel is the only way out.
    ''' </summary>
    Private Sub SetError(strError As String)
        lblError.Text = strError
        clList.Items(0).State = CompletionListItemState.Incomplete
        clList.Items(1).State = CompletionListItemState.Incomplete
        clList.Items(2).State = CompletionListItemState.Incomplete
        clList.Items(3).State = CompletionListItemState.Incomplete
        wWizard.SelectedPage = wpError
        butBack.Enabled = False
        butNext.Enabled = False
        butNext.Text = "&Next >"
    End Sub

    Private Sub LoadCalibration()
        ' update the form
        txtLowPoint.Text = m_aiAnalogInput.CalibrationNearHeight
        txtHighPoint.Text = m_aiAnalogInput.CalibrationFarHeight
    End Sub

    Private Sub SaveCalibration()
        ' we read the current settings back from the sensor to set the configuration
        Settings.HeightSensorCalibration = m_aiAnalogInput.CalibrationData
        Settings.SaveSettings()
    End Sub


End Class
