' Draws a fork-height meter into an off-screen bitmap and copies that bitmap to the screen when
' the control paints. Readings arrive from the attached IAnalogInput through its DistanceReceived
' event and are moved onto the UI thread. Only calibrated distances that differ from the stored
' height update ForkHeight and trigger a redraw. The colour and scale setters also redraw, and a
' resize replaces the bitmap to match the client area. Resize, paint, redraw and disposal all use
' that one bitmap, so each touches it only while holding the lock on the control itself.
Imports System.ComponentModel
Imports System.Drawing

Partial Public Class ForkHeightMeter
  Inherits Control

  ''' <summary>
  ''' Matches the handler's signature so BeginInvoke can call that same handler again on the UI
  ''' thread.
  ''' </summary>
  Private Delegate Sub DistanceReceivedDelegate(ByVal sender As Object, ByVal e As DistanceReceivedEventArgs)

  ''' <summary>
  ''' Declared WithEvents, so assigning AnalogInputDevice detaches DistanceReceived from the old
  ''' device and attaches it to the new one.
  ''' </summary>
  Private WithEvents m_aiAnalog As IAnalogInput 'Analog Input Device connected to this control

  Private m_cForeColor As Color = Color.Blue
  ''' <summary>
  ''' The default matches the field's starting value, so the designer serialises ForeColor only when
  ''' it has been changed.
  ''' </summary>
  <DefaultValue(GetType(Color), "Blue")> _
  Public Overrides Property ForeColor() As Color
    Get
      Return m_cForeColor
    End Get
    Set(ByVal value As Color)
      If Not m_cForeColor = value Then
        m_cForeColor = value
        RedrawBackBuffer()
      End If
    End Set
  End Property

  Private m_cBackColor As Color = SystemColors.Control
  <DefaultValue(GetType(Color), "Control")> _
  Public Overrides Property BackColor() As Color
    Get
      Return m_cBackColor
    End Get
    Set(ByVal value As Color)
      If Not m_cBackColor = value Then
        m_cBackColor = value
        RedrawBackBuffer()
      End If
    End Set
  End Property

  Private m_sngScaleHeightInMeters As Single = 10.0F
  <DefaultValue(10.0F)> _
  Public Property ScaleHeightInMeters() As Single
    Get
      Return m_sngScaleHeightInMeters
    End Get
    Set(ByVal value As Single)
      ' Zero or negative values are ignored, so setting 0 leaves the scale where it was, which is
      ' 10 at start.
      If value <> m_sngScaleHeightInMeters And _
         value > 0 Then
        m_sngScaleHeightInMeters = value
        RedrawBackBuffer()
      End If
    End Set
  End Property

  Private m_sngForkHeight As Single = 0.0F
  Public ReadOnly Property ForkHeight() As Single
    Get
      Return m_sngForkHeight
    End Get
  End Property

  Public Property AnalogInputDevice() As IAnalogInput
    Get
      Return m_aiAnalog
    End Get
    Set(ByVal value As IAnalogInput)
      If m_aiAnalog IsNot value Then
        m_aiAnalog = value
      End If
    End Set
  End Property

  Private m_bmpBackBuffer As Bitmap

  Public Sub New()

    If ClientSize.Width > 0 AndAlso ClientSize.Height <> 0 Then
      SyncLock Me
        m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
      End SyncLock
      RedrawBackBuffer()
    End If

  End Sub

  Private Sub ForkHeightMeter_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        m_bmpBackBuffer.Dispose()
        m_bmpBackBuffer = Nothing
      End If
      ' A Bitmap cannot have a zero width or height, so a control sized to nothing has no buffer.
      If ClientSize.Width > 0 AndAlso ClientSize.Height > 0 Then m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
    End SyncLock

    RedrawBackBuffer()
  End Sub

  Private Sub ForkHeightMeter_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        m_bmpBackBuffer.Dispose()
        m_bmpBackBuffer = Nothing
      End If
    End SyncLock
  End Sub

  ''' <summary>
  ''' Left empty so the background is not erased before OnPaint covers the client area with the
  ''' buffer, which would show as a flash.
  ''' </summary>
  Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then
        e.Graphics.DrawImageUnscaled(m_bmpBackBuffer, 0, 0)
      End If
    End SyncLock
  End Sub

  Private Sub m_aiAnalog_DistanceReceived(ByVal sender As Object, ByVal e As DistanceReceivedEventArgs) Handles m_aiAnalog.DistanceReceived
    ' A reading raised on another thread is queued to the UI thread with BeginInvoke, where this
    ' method runs again and InvokeRequired is false.
    If InvokeRequired Then
      Me.BeginInvoke(New DistanceReceivedDelegate( _
        AddressOf m_aiAnalog_DistanceReceived), sender, e)
    Else
      OnDistanceReceived(e)
    End If
  End Sub

  Private Sub OnDistanceReceived(ByVal e As DistanceReceivedEventArgs)
    ' Uncalibrated readings are dropped, and a repeat of the stored value (2.5 followed by 2.5)
    ' skips the redraw.
    If e.Calibrated AndAlso _
        m_sngForkHeight <> e.Distance Then
      m_sngForkHeight = e.Distance
      RedrawBackBuffer()
    End If
  End Sub

  Private Sub RedrawBackBuffer()

    SyncLock Me
      If m_bmpBackBuffer IsNot Nothing Then

        Using g As Graphics = Graphics.FromImage(m_bmpBackBuffer)
          ' The height is reduced by 2 pixels, so a 100x50 control hands DrawMeter the rectangle
          ' 0,0,100,48.
          DrawMeter(g, New RectangleF(0, 0, ClientSize.Width, ClientSize.Height - 2))
          g.Flush()
        End Using

        ' Invalidate queues a paint, and OnPaint then copies this freshly drawn buffer.
        Invalidate()
      End If
    End SyncLock

  End Sub

End Class
