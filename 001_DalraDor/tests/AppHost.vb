Imports System.Threading

''' <summary>
''' Runs the program as a user starts it: modMain.Main on its own thread, with the settings folder
''' under a fresh XDG_DATA_HOME. Tests reach the windows through Application.OpenForms.
''' </summary>
Public Class AppHost
    Implements IDisposable

    Private m_tMain As Thread
    Public ReadOnly DataHome As String

    Public Sub New(Optional actSettings As Action(Of clsSettings) = Nothing, Optional strDataHome As String = Nothing)
        DataHome = If(strDataHome, UseFreshDataHome())
        If actSettings IsNot Nothing Then
            Dim sSettings As New clsSettings
            actSettings(sSettings)
            sSettings.SaveSettings()
        End If
        m_tMain = New Thread(AddressOf modMain.Main)
        m_tMain.SetApartmentState(ApartmentState.STA)
        m_tMain.Start()
        WaitFor(Function() MainForm IsNot Nothing AndAlso MainForm.IsHandleCreated AndAlso Movements IsNot Nothing)
        m_tUpload = DirectCast(GetType(clsDataStore).GetField("m_tUploadThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(modMain.DataStore), Thread)
    End Sub

    Private m_tUpload As Thread

    ''' <summary>Points the settings folder at a new empty folder and returns it.</summary>
    Public Shared Function UseFreshDataHome() As String
        Dim strHome As String = Path.Combine(Path.GetTempPath(), "dalrador-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strHome)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", strHome)
        Return strHome
    End Function

    Public Shared Function OpenForm(Of T As Form)() As T
        SyncLock Application.OpenForms
            Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
        End SyncLock
    End Function

    Public ReadOnly Property MainForm As frmMain
        Get
            Return OpenForm(Of frmMain)()
        End Get
    End Property

    Public ReadOnly Property Movements As frmMovements
        Get
            Return OpenForm(Of frmMovements)()
        End Get
    End Property

    ''' <summary>Runs the action on the form's own thread and waits for it.</summary>
    Public Shared Sub OnUi(frmForm As Form, actAction As Action)
        frmForm.Invoke(actAction)
    End Sub

    Public Shared Function OnUi(Of T)(frmForm As Form, fnFunction As Func(Of T)) As T
        Return DirectCast(frmForm.Invoke(fnFunction), T)
    End Function

    ''' <summary>Starts the action on the form's thread without waiting, for one that opens a dialog.</summary>
    Public Shared Sub PostUi(frmForm As Form, actAction As Action)
        frmForm.BeginInvoke(actAction)
    End Sub

    Public Shared Sub WaitFor(fnCondition As Func(Of Boolean), Optional intSeconds As Integer = 15)
        Dim dtEnd As Date = Date.Now.AddSeconds(intSeconds)
        Do Until fnCondition()
            If Date.Now > dtEnd Then Throw New TimeoutException("Condition not met in time.")
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Answers the open message box whose caption is given, and returns its text.</summary>
    Public Shared Function Answer(strCaption As String, drResult As DialogResult) As String
        Dim frmBox As Form = Nothing
        WaitFor(Function()
                    SyncLock Application.OpenForms
                        frmBox = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = strCaption AndAlso f.Visible AndAlso Not f.IsDisposed)
                    End SyncLock
                    Return frmBox IsNot Nothing
                End Function)
        ' Mono's message box keeps its text in this field.
        Dim strText As String = CStr(frmBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmBox))
        frmBox.BeginInvoke(New Action(Sub() frmBox.DialogResult = drResult))
        WaitFor(Function() frmBox.IsDisposed OrElse Not frmBox.Visible)
        Return strText
    End Function

    ''' <summary>A control of a form by its name, private ones included.</summary>
    Public Shared Function Find(Of T As Control)(ctlParent As Control, strName As String) As T
        Return DirectCast(ctlParent.Controls.Find(strName, True)(0), T)
    End Function

    ''' <summary>Raises a control's Click as a tap on it does.</summary>
    Public Shared Sub Tap(ctlControl As Control)
        Raise(ctlControl, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Calls a control's protected On... method, as the user's action on it does.</summary>
    Public Shared Sub Raise(ctlControl As Control, strMethod As String, eaArgs As EventArgs)
        Dim tType As Type = ctlControl.GetType()
        Dim miMethod As Reflection.MethodInfo = Nothing
        Do While miMethod Is Nothing
            miMethod = tType.GetMethod(strMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            tType = tType.BaseType
        Loop
        miMethod.Invoke(ctlControl, New Object() {eaArgs})
    End Sub

    ''' <summary>Opens a Settings menu entry and returns the page it pushed.</summary>
    Public Function OpenSettingsPage(Of T As Form)(fnItem As Func(Of frmMain, ToolStripMenuItem)) As T
        Dim frmMainForm As frmMain = MainForm
        OnUi(frmMainForm, Sub() fnItem(frmMainForm).PerformClick())
        WaitFor(Function() OpenForm(Of T)() IsNot Nothing)
        Return OpenForm(Of T)()
    End Function

    ''' <summary>Closes the main window if it is still open and waits until Main has returned.</summary>
    Public Function Shutdown() As Boolean
        If m_tMain Is Nothing Then Return True
        Dim frmMainForm As frmMain = MainForm
        Try
            If frmMainForm IsNot Nothing Then PostUi(frmMainForm, Sub() frmMainForm.Close())
        Catch ex As InvalidOperationException
            ' Already closing.
        End Try
        ' Main has ended, and so has the local store's upload thread.
        Dim blnEnded As Boolean = m_tMain.Join(TimeSpan.FromSeconds(30)) AndAlso m_tUpload.Join(TimeSpan.FromSeconds(30))
        m_tMain = Nothing
        Return blnEnded
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Shutdown() Then Throw New TimeoutException("The program did not end.")
    End Sub
End Class
