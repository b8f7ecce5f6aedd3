''' <summary>
''' Panel serving as one wizard page, hidden from the toolbox; its designer lets controls be dropped
''' onto it in design view but locks the page against moving or resizing there.
''' </summary>
<System.ComponentModel.DefaultEvent("Click")> _
<System.ComponentModel.ToolboxItem(False)> _
<System.ComponentModel.Designer(GetType(WizardPage.WizardPageDesigner))> _
Public Class WizardPage
    Inherits Panel

    Friend Class WizardPageDesigner
        Inherits System.Windows.Forms.Design.ParentControlDesigner

        Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
            Get
                SelectionRules = System.Windows.Forms.Design.SelectionRules.Locked Or System.Windows.Forms.Design.SelectionRules.Visible
            End Get
        End Property

    End Class

End Class
