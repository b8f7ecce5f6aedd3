Imports Dataq.Simple
Imports System.IO.Ports

''' <summary>
''' Main window. Pages sit in a stack inside pnlContainer, and only the current one is shown.
''' </summary>
Public Class frmMain
#Region " Form Control Handling "

    ' This field stores the stack of open Form objects.
    Private m_lstFormStack As New List(Of Form)

    ' This field stores the currently focused form.
    Private WithEvents m_frmCurrentForm As Form

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Add the initial movement page form to the form stack to begin with.
        PushForm(New frmMovements)

    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clear the form stack.
        ClearFormStack()

    End Sub

    ''' <summary>
    ''' Attached to every stacked form, so a text change in any of them rebuilds the title from the
    ''' current form.
    ''' </summary>
    Private Sub Form_TextChanged(sender As Object, e As EventArgs)
        ' If the title of the current form changes, update this form's title to the updated title.
        SyncLock Me
            Me.Text = "Sample Tracking - " & m_frmCurrentForm.Text
        End SyncLock

    End Sub

    ''' <summary>
    ''' Reached only when a page closes itself. UnloadForm detaches this handler before its own
    ''' Close, so PopForm is not entered twice.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs)
        ' Unload the form, and bring back the next form in the stack if it's open.
        PopForm(DirectCast(sender, Form))

    End Sub

    Public Sub PushForm(frmForm As Form)
        ' Adds the given form to the form stack and activates it.
        SyncLock Me
            ' Load the form into the parent window and show it.
            LoadForm(frmForm)

            ' Add the form to the form stack and activate it.
            m_lstFormStack.Add(frmForm)
            ' The form underneath is hidden, not unloaded, so popping back shows it as it was.
            ActivateForm(frmForm)

        End SyncLock

    End Sub

    ''' <summary>
    ''' Pushes before popping, so the stack never reaches zero in between, which would close the
    ''' main window. Nothing is ignored.
    ''' </summary>
    Public Sub ReplaceForm(frmForm As Form)
        ' Replace the currently open form with a new form.

        If frmForm IsNot Nothing Then
            ' Add the new form to the stack, then remove the old form.
            Dim frmOldForm As Form

            SyncLock Me
                If m_lstFormStack.Count > 0 Then
                    frmOldForm = m_lstFormStack(m_lstFormStack.Count - 1)
                Else
                    frmOldForm = Nothing
                End If
            End SyncLock

            PushForm(frmForm)
            If frmOldForm IsNot Nothing Then PopForm(frmOldForm)

        End If

    End Sub

    Public Sub PopForm(frmForm As Form)
        ' Unloads a form from the form stack.

        ' If we are unloading the currently active form, first select another form in the
        ' form stack to be activated.
        Dim frmNewForm As Form = Nothing
        SyncLock Me
            If frmForm Is m_frmCurrentForm Then
                ' Find the latest form that's not the form being unloaded.
                For Each frmOpenForm As Form In m_lstFormStack
                    ' Keeps the last match. With stack A, B, C and C current, B becomes current.
                    If frmForm IsNot frmOpenForm Then frmNewForm = frmOpenForm
                Next

                ActivateForm(frmNewForm)
            End If

            ' Remove the form from the stack and unload the form.
            If frmForm IsNot Nothing Then
                UnloadForm(frmForm)
                ' A form not in the stack is still closed and disposed. When the last form goes,
                ' the main window closes.
                m_lstFormStack.Remove(frmForm)
            End If

            ' If there are no forms in the form stack, exit the application.
            If m_lstFormStack.Count = 0 Then Me.Close()

        End SyncLock

    End Sub

    Private Sub ClearFormStack()
        ' Unload all forms in the form stack, and clear out the form stack.
        Dim frmForm As Form

        SyncLock Me
            ' Hides the current form and leaves none current before all are disposed.
            ActivateForm(Nothing)

            ' The list is cleared after the loop. Because UnloadForm removes its handlers first,
            ' Close cannot reach PopForm and change the list mid-loop.
            For Each frmForm In m_lstFormStack
                UnloadForm(frmForm)
            Next

            m_lstFormStack.Clear()
        End SyncLock

    End Sub

    Private Sub LoadForm(frmForm As Form)
        ' Connect the form to the parent window and arrange it to match the rest of the form stack.
        AddHandler frmForm.TextChanged, AddressOf Form_TextChanged
        AddHandler frmForm.FormClosed, AddressOf Form_FormClosed

        frmForm.MdiParent = Me
        frmForm.Parent = pnlContainer
        frmForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        frmForm.Dock = DockStyle.Fill

    End Sub

    Private Sub UnloadForm(frmForm As Form)
        ' Disconnect the form from the parent window.
        RemoveHandler frmForm.TextChanged, AddressOf Form_TextChanged
        RemoveHandler frmForm.FormClosed, AddressOf Form_FormClosed

        frmForm.Parent = Nothing
        frmForm.MdiParent = Nothing
        frmForm.Close()
        frmForm.Dispose()

    End Sub

    ''' <summary>
    ''' Nothing only hides the current form and leaves none current.
    ''' </summary>
    Private Sub ActivateForm(frmNewForm As Form)
        ' Shows the selected form.
        Dim frmOldForm As Form = m_frmCurrentForm

        ' First show the new form.
        If frmNewForm IsNot Nothing Then
            frmNewForm.Show()
            frmNewForm.BringToFront()
            m_frmCurrentForm = frmNewForm

            ' Update the title of this form to match.
            Me.Text = "Sample Tracking - " & frmNewForm.Text
        End If

        ' Then hide the old form.
        If frmOldForm IsNot Nothing Then
            frmOldForm.Hide()
            If m_frmCurrentForm Is frmOldForm Then m_frmCurrentForm = Nothing
        End If

    End Sub

#End Region

#Region " Menu Handling "

    Private Sub mnuSettingsConfig_Click(sender As Object, e As EventArgs) Handles mnuSettingsConfig.Click
        PushForm(New frmConfiguration)

    End Sub

    Private Sub mnuSettingsHeightCal_Click(sender As Object, e As EventArgs) Handles mnuSettingsHeightCal.Click
        PushForm(New frmHeightCal)

    End Sub

    Private Sub mnuSettingsBarcodeCal_Click(sender As Object, e As EventArgs) Handles mnuSettingsBarcodeCal.Click
        PushForm(New frmBarcodeCal)

    End Sub

    Private Sub mnuSettingsRfidCal_Click(sender As Object, e As EventArgs) Handles mnuSettingsRfidCal.Click
        PushForm(New frmRfidCal)

    End Sub

    Private Sub mnuSettingsExit_Click(sender As Object, e As EventArgs) Handles mnuSettingsExit.Click
        ' Closing runs FormClosing, which unloads every stacked page.
        If MsgBox("Are you sure you want to exit?", MsgBoxStyle.YesNo, "Exit Application") = MsgBoxResult.Yes Then
            ' Initiate the application shutdown process.
            Me.Close()
        End If

    End Sub

#End Region

End Class
