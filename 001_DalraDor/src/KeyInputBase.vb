''' <summary>
''' Serves as a base user control for key-entry controls. It declares four events that report a
''' typed key, Enter, Backspace and Clear, and Friend methods that raise them, so only code in the
''' same assembly can fire the events while forms just subscribe. The DefaultEvent attribute makes
''' Input the event the designer wires up by default.
''' </summary>
<System.ComponentModel.DefaultEvent("Input")>
Public Class KeyInputBase
    Inherits System.Windows.Forms.UserControl

    Public Event Input(ByVal strKeyChar As String)
    Public Event InputEnter()
    Public Event InputBackspace()
    Public Event InputClear()

    ''' <summary>
    ''' The setter discards the value and the getter returns False, so unless a subclass overrides
    ''' it the property reads False. DefaultValue True only tells the designer when to skip
    ''' serializing it. EnableClear and EnableBackspace behave the same way.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible)>
    <System.ComponentModel.Description("Enables or disables the Enter button.")>
    Public Overridable Property EnableEnter() As Boolean
        Set(ByVal Value As Boolean)
        End Set
        Get
            Return False
        End Get
    End Property

    <System.ComponentModel.Description("Enables or disables the Clear button.")>
    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Overridable Property EnableClear() As Boolean
        Set(ByVal Value As Boolean)
        End Set
        Get
            Return False
        End Get
    End Property

    <System.ComponentModel.DefaultValue(True)>
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible)>
    <System.ComponentModel.Description("Enables or disables the Backspace button.")>
    Public Overridable Property EnableBackspace() As Boolean
        Set(ByVal Value As Boolean)
        End Set
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The string reaches Input handlers unchanged; each of these Friend methods only forwards to
    ''' its matching RaiseEvent.
    ''' </summary>
    Friend Sub OnInput(ByVal strKeyChar As String)
        RaiseEvent Input(strKeyChar)
    End Sub

    Friend Sub OnInputEnter()
        RaiseEvent InputEnter()
    End Sub

    Friend Sub OnInputBackspace()
        RaiseEvent InputBackspace()
    End Sub

    Friend Sub OnInputClear()
        RaiseEvent InputClear()
    End Sub

End Class
