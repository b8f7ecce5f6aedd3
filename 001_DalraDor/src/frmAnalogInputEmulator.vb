''' <summary>
''' Turns each scroll of tbVoltage into a NewVoltage event whose voltage is the control's value
''' divided by ten. For example, position 25 sends 2.5. Only whole tenths can be produced.
''' </summary>
Public Class frmAnalogInputEmulator

    Public Class NewVoltageEventArgs
        Inherits EventArgs

        Private m_sngVoltage As Single

        Public ReadOnly Property Voltage As Single
            Get
                Return m_sngVoltage
            End Get
        End Property

        Public Sub New(sngVoltage As Single)
            m_sngVoltage = sngVoltage
        End Sub
    End Class

    Public Event NewVoltage(sender As Object, e As NewVoltageEventArgs)

    Private Sub tbVoltage_Scroll(sender As Object, e As EventArgs) Handles tbVoltage.Scroll
        RaiseEvent NewVoltage(Me, New NewVoltageEventArgs(tbVoltage.Value / 10))
    End Sub

End Class
