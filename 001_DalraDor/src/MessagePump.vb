''' <summary>
''' The emulator windows are created on the device management thread, so that thread processes its
''' own pending window messages.
''' </summary>
Public NotInheritable Class MessagePump

    Public Shared Sub ProcessAll()
        Application.DoEvents()
    End Sub
End Class
