''' <summary>
''' One shared instance, reached through Instance, through which code announces that stillage names
''' changed; InformStillageNamesChanged raises the event synchronously on the caller's thread to
''' every subscriber.
''' </summary>
Public Class clsApplicationMessenger
    Private Shared m_amInstance As New clsApplicationMessenger
    Public Sub New()

    End Sub

    Public Shared ReadOnly Property Instance() As clsApplicationMessenger
        Get
            Return m_amInstance
        End Get
    End Property


    Public Delegate Sub OnStillageNamesChangedEventHandler()
    Public Event OnStillageNamesChanged As OnStillageNamesChangedEventHandler
    Public Sub InformStillageNamesChanged()
        RaiseEvent OnStillageNamesChanged()
    End Sub


End Class
