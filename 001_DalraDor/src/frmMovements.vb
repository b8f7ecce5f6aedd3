''' <summary>
''' Lets an operator start, finish or cancel a recorded movement of a tagged item, using the tag,
''' location and height that the shared device manager reports. The form holds that manager in a
''' WithEvents field from load until it is disposed. Every device status event and every tag,
''' location or height update goes through OnDeviceActivity on the UI thread, which refreshes the
''' location labels and then SetMovementStatus. SetMovementStatus decides which of PickUp and
''' SetDown can be tapped, and each click handler rechecks the same readings before calling
''' DataStore and refreshing. The height, location and tag dialogs write manual values back into the
''' manager.
''' </summary>
Public Class frmMovements
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whichever manager is assigned
    ''' here; assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents m_dmDevices As clsDeviceManager

    Private Sub frmMovements_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Assigning the field hooks up the device events, and the following SetMovementStatus sets
        ' the buttons and labels before any event arrives.
        Me.m_dmDevices = DeviceManager
        SetMovementStatus()
    End Sub

    Private Sub frmMovements_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Clearing the WithEvents field unhooks the handlers, so devices closed at shutdown do not
        ' call into this disposed form.
        Me.m_dmDevices = Nothing
    End Sub

    Private Sub ittPickUp_Click(sender As Object, e As EventArgs) Handles ittPickUp.Click
        Log.LogInfo("PickUp button tapped.")
        Log.LogTrace("Getting current location.")
        ' The readings are taken once, so the check below and the StartMove call use the same set
        ' of values.
        Dim strLocation As String = m_dmDevices.Location

        Log.LogTrace("Getting current height.")
        Dim decHeight As Decimal = m_dmDevices.Height

        Log.LogTrace("Getting current height validity.")
        Dim blnHeightValid As Boolean = m_dmDevices.HeightValid

        Log.LogTrace("Getting current height calibration state.")
        Dim blnHeightCalibrated As Boolean = m_dmDevices.HeightCalibrated

        Log.LogTrace("Getting current tag.")
        Dim strTag As String = m_dmDevices.Tag

        ' This is the same condition as PickUp's Tappable in SetMovementStatus, but without the
        ' MovementInProgress test.
        If (strLocation IsNot Nothing) AndAlso blnHeightValid AndAlso blnHeightCalibrated AndAlso (strTag IsNot Nothing) Then
            Try
                Log.LogInfo("Starting movement in data store.")
                DataStore.StartMove(strTag, Date.UtcNow, strLocation, decHeight)

            Catch ex As Exception
                Log.LogException("Exception starting movement in data store.", ex)
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Pick Up")
                ' On failure the status is not refreshed, so the buttons and labels keep their
                ' previous state.
                Exit Sub

            End Try

            Log.LogInfo("Updating UI movement state.")
            SetMovementStatus()
        Else
            Log.LogInfo("Current status not valid for movement begin.")

        End If
    End Sub

    Private Sub ittSetDown_Click(sender As Object, e As EventArgs) Handles ittSetDown.Click
        Dim strLocation As String = m_dmDevices.Location
        Dim decHeight As Decimal = m_dmDevices.Height
        Dim blnHeightValid As Boolean = m_dmDevices.HeightValid
        Dim blnHeightCalibrated As Boolean = m_dmDevices.HeightCalibrated

        Log.LogInfo("SetDown button tapped.")
        Log.LogTrace("Getting current location.")
        strLocation = m_dmDevices.Location

        Log.LogTrace("Getting current height.")
        decHeight = m_dmDevices.Height

        Log.LogTrace("Getting current height validity.")
        blnHeightValid = m_dmDevices.HeightValid

        Log.LogTrace("Getting current height calibration state.")
        blnHeightCalibrated = m_dmDevices.HeightCalibrated

        ' Unlike pick-up, no tag is required here, and EndMove is not given one.
        If (strLocation IsNot Nothing) AndAlso blnHeightValid AndAlso blnHeightCalibrated Then

            Try
                Log.LogInfo("Ending movement in data store.")
                DataStore.EndMove(Date.UtcNow, strLocation, decHeight)

            Catch ex As Exception
                Log.LogException("Exception ending movement in data store.", ex)
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Set Down")
                Exit Sub

            End Try

            Log.LogInfo("Updating UI movement state.")
            SetMovementStatus()
        Else
            Log.LogInfo("Current status not valid for movement end.")

        End If
    End Sub

    ''' <summary>
    ''' The cancel label can always be clicked, so this guard turns a click with no movement in
    ''' progress into a no-op.
    ''' </summary>
    Private Sub lblCancel_Click(sender As Object, e As EventArgs) Handles lblCancel.Click
        If DataStore.MovementInProgress Then
            DataStore.CancelMove()
            SetMovementStatus()
        End If
    End Sub

    Private Sub hdHeight_Click(sender As Object, e As EventArgs) Handles hdHeight.Click
        Using frmHt As New frmHeight
            If frmHt.ShowDialog(Me) = DialogResult.OK Then
                ' Only an OK result applies the value. The Using block disposes the modal dialog,
                ' which ShowDialog does not do by itself.
                m_dmDevices.SetManualHeight(frmHt.Value)
            End If
        End Using
    End Sub

    Private Sub ldLocation_Click(sender As Object, e As EventArgs) Handles ldLocation.Click
        Using frmLoc As New frmLocation
            If frmLoc.ShowDialog(Me) = DialogResult.OK Then
                m_dmDevices.Location = frmLoc.Value
            End If
        End Using
    End Sub

    Private Sub tdTag_Click(sender As Object, e As EventArgs) Handles tdTag.Click
        Using frmTg As New frmTag
            If frmTg.ShowDialog(Me) = DialogResult.OK Then
                m_dmDevices.Tag = frmTg.Value
            End If
        End Using
    End Sub

    ''' <summary>
    ''' One handler serves all three device status events, and the event arguments are ignored.
    ''' </summary>
    Private Sub m_dmDevices_DeviceStatusChanged(sender As Object, e As DeviceStatusChangedEventArgs) Handles m_dmDevices.AnalogDeviceStatusChanged, m_dmDevices.BarcodeDeviceStatusChanged, m_dmDevices.RfidDeviceStatusChanged
        OnDeviceActivity()
    End Sub

    Private Sub m_dmDevices_Updated(sender As Object, e As EventArgs) Handles m_dmDevices.TagUpdated, m_dmDevices.LocationUpdated, m_dmDevices.HeightUpdated
        OnDeviceActivity()
    End Sub

    Private Sub OnDeviceActivity()
        If Me.InvokeRequired Then
            ' Device events may arrive off the UI thread. BeginInvoke queues this same method on
            ' the form's thread without blocking the caller, and that second call takes the Else
            ' branch.
            Me.BeginInvoke(New OnDeviceActivityDelegate(AddressOf OnDeviceActivity))
        Else
            UpdateLocationDisplay()
            SetMovementStatus()
        End If
    End Sub

    Private Sub SetMovementStatus()
        Dim strLocation As String = m_dmDevices.Location
        Dim decHeight As Decimal = m_dmDevices.Height
        Dim blnHeightValid As Boolean = m_dmDevices.HeightValid
        Dim blnHeightCalibrated As Boolean = m_dmDevices.HeightCalibrated
        Dim strTag As String = m_dmDevices.Tag

        Try
            ' Example: location and tag set, height valid and calibrated, no movement gives PickUp
            ' tappable and SetDown not. Once StartMove makes MovementInProgress true, the two
            ' swap.
            ittPickUp.Tappable = ((strLocation IsNot Nothing) AndAlso blnHeightValid AndAlso blnHeightCalibrated AndAlso (strTag IsNot Nothing) AndAlso Not DataStore.MovementInProgress)
            ittSetDown.Tappable = ((strLocation IsNot Nothing) AndAlso blnHeightValid AndAlso blnHeightCalibrated AndAlso DataStore.MovementInProgress)

            ' During a movement the cancel label turns red, and the set-down label takes
            ' ControlText while the pick-up label is drawn in the Control colour. Outside a
            ' movement the two labels swap colours.
            If DataStore.MovementInProgress Then
                lblCancel.ForeColor = Color.Red
                lblPickUpLocation.ForeColor = Color.FromKnownColor(KnownColor.Control)
                lblSetDownLocation.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
            Else
                lblCancel.ForeColor = Color.FromArgb(&HC0C0C0)
                lblPickUpLocation.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                lblSetDownLocation.ForeColor = Color.FromKnownColor(KnownColor.Control)
            End If

        Catch ex As Exception
            ' Exceptions from DataStore or the controls are logged and not rethrown, so a refresh
            ' triggered by an event or a click cannot fail out of its handler.
            Log.LogException("Error setting the movement status", ex)
        End Try

    End Sub

    Private Sub UpdateLocationDisplay()
        Dim strLocation As String

        ' With no manager assigned, both labels show a dash instead.
        If (m_dmDevices IsNot Nothing) Then
            strLocation = m_dmDevices.Location

        Else
            strLocation = "-"

        End If

        lblPickUpLocation.Text = strLocation
        lblSetDownLocation.Text = strLocation

    End Sub


    ''' <summary>
    ''' A parameterless delegate, used only to marshal OnDeviceActivity through BeginInvoke.
    ''' </summary>
    Private Delegate Sub OnDeviceActivityDelegate()
End Class
