''' <summary>
''' Program entry point. It registers a handler that logs unhandled exceptions and loads settings,
''' falling back to a new clsSettings if loading throws. It then creates the shared device manager
''' and data store and runs the main form until the form closes. After that it disposes the form,
''' the data store and the device manager in that order. Settings must be assigned before anything
''' is logged, because logging checks it. PushForm, ReplaceForm and PopForm forward to the main
''' form, so they rely on Main having created it.
''' </summary>
Module modMain

 Public Settings As clsSettings
 Public DeviceManager As clsDeviceManager
 Public DataStore As clsDataStore
 Private m_frmMain As frmMain

 <STAThread>
 Public Sub Main()
  Call Application.EnableVisualStyles()

  AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GlobalUnhandledException

  Try
   Settings = clsSettings.LoadSettings
  Catch
   Settings = New clsSettings
  End Try

  DeviceManager = New clsDeviceManager
  DataStore = New clsDataStore

  m_frmMain = New frmMain()

  Call Application.Run(m_frmMain)

  Call m_frmMain.Dispose()
  m_frmMain = Nothing
  Call DataStore.Dispose()
  DataStore = Nothing
  Call DeviceManager.Dispose()
  DeviceManager = Nothing

  RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GlobalUnhandledException
 End Sub

 Public Sub PushForm(frmForm As Form)
  Call m_frmMain.PushForm(frmForm)
 End Sub

 Public Sub ReplaceForm(frmForm As Form)
  Call m_frmMain.ReplaceForm(frmForm)
 End Sub

 Public Sub PopForm(frmForm As Form)
  Call m_frmMain.PopForm(frmForm)
 End Sub

 Private Sub GlobalUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
  Try
   If e.IsTerminating Then
    Call Log.LogException("Unhandled exception in application. Application is terminating.", CType(e.ExceptionObject, Exception))
   Else
    Call Log.LogException("Unhandled exception in application. Application is NOT terminating.", CType(e.ExceptionObject, Exception))
   End If
  Catch ex As Exception

  End Try
 End Sub
End Module
