''' <summary>
''' Typed list of wizard pages bound to one Wizard, so that assigning a page by index selects it and
''' removing the selected page moves the selection to a neighbour. Add, AddRange and Insert only
''' store pages and leave the selection unchanged.
''' </summary>
Public Class WizardPageCollection
    Inherits System.Collections.CollectionBase

    Private m_wOwner As Wizard


    Public Sub New(wOwner As Wizard)
        MyBase.New()
        m_wOwner = wOwner
    End Sub

    Default Public Property Item(intIndex As Integer) As WizardPage
        Get
            Return List.Item(intIndex)
        End Get
        Set(value As WizardPage)
            List.Item(intIndex) = value
            m_wOwner.SelectedPage = value
        End Set
    End Property

    Public Function Add(value As WizardPage) As Integer
        Return List.Add(value)
    End Function

    Public Sub AddRange(value() As WizardPage)
        For Each wpPage As WizardPage In value
            List.Add(wpPage)
        Next
    End Sub

    Public Function IndexOf(value As WizardPage) As Integer
        Return List.IndexOf(value)
    End Function

    Public Sub Insert(index As Integer, value As WizardPage)
        List.Insert(index, value)
    End Sub

    Public Overloads Sub Remove(value As WizardPage)
        If Me.List.Contains(value) Then
            If m_wOwner.SelectedPage Is value Then
                ' A removed selected page passes selection to the previous page, else the next,
                ' else none; e.g. removing index 0 of three selects the old index 1 before the
                ' list shifts down.
                If Me.List.IndexOf(value) > 0 Then
                    m_wOwner.SelectedPage = Me.List(Me.List.IndexOf(value) - 1)
                ElseIf List.Count > 1 Then
                    m_wOwner.SelectedPage = Me.List(Me.List.IndexOf(value) + 1)
                Else
                    m_wOwner.SelectedPage = Nothing
                End If
            End If

        End If
        List.Remove(value)
    End Sub

    Public Function Contains(value As WizardPage) As Boolean
        Return List.Contains(value)
    End Function
End Class
