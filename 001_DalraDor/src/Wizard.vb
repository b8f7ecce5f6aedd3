''' <summary>
''' Shows one WizardPage at a time, filling the client area, chosen from a WizardPageCollection that
''' holds this wizard as owner. Setting SelectedPage hides the old page and adds, sizes and fronts
''' the new one; OnResize keeps it sized, and other controls added to the wizard are moved onto it.
''' </summary>
Public Class Wizard
    Private m_wpcPages As WizardPageCollection
    Private m_wpSelectedPage As WizardPage

    Public Sub New()
        InitializeComponent()
        m_wpcPages = New WizardPageCollection(Me)
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Pages() As WizardPageCollection
        Get
            Return m_wpcPages
        End Get
    End Property

    Public Property SelectedPage() As WizardPage
        Get
            Return m_wpSelectedPage
        End Get
        Set(value As WizardPage)
            ' SwitchPage runs before the field is set because it hides the page still stored
            ' there; assigning Nothing hides the current page and shows none.
            If m_wpSelectedPage IsNot value Then
                SwitchPage(value)
            End If
            m_wpSelectedPage = value
        End Set
    End Property

    Private Sub SwitchPage(wpPage As WizardPage)
        'Hide the current page
        If m_wpSelectedPage IsNot Nothing Then
            m_wpSelectedPage.Visible = False
        End If

        'Show the new page
        If wpPage IsNot Nothing Then
            If Not Me.Controls.Contains(wpPage) Then
                Me.Controls.Add(wpPage)
            End If
            wpPage.SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
            wpPage.Visible = True
            wpPage.BringToFront()
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        If m_wpSelectedPage IsNot Nothing Then
            m_wpSelectedPage.SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        End If
        MyBase.OnResize(e)
    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        'Other controls go onto the selected page
        If Not TypeOf e.Control Is WizardPage Then
            ' Adding it to the page re-parents it off the wizard; with no page selected it stays
            ' here, and the base ControlAdded handling is skipped either way.
            If m_wpSelectedPage IsNot Nothing Then
                m_wpSelectedPage.Controls.Add(e.Control)
            End If
        Else
            MyBase.OnControlAdded(e)
        End If
    End Sub

End Class
