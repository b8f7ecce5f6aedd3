' A Windows Forms control that shows one image, centered over its back color, and raises Click
' only while it is tappable. Every property setter and each resize redraw an off-screen bitmap the
' size of the client area. When the control is not tappable, the image is tinted through a color
' matrix. Painting only copies that bitmap to the screen. Every access to the bitmap locks the
' control instance, and the bitmap is disposed on resize and on disposal.
Imports System.Drawing.Imaging

<System.ComponentModel.DefaultEvent("Click")> _
Public Class ImageTapTarget : Inherits System.Windows.Forms.Control

	Private m_bmpBackBuffer As Bitmap

	Private m_imgImage As Image

	Private m_blnTappable As Boolean

	''' <summary>
	''' Multiplies the image's alpha while not tappable, so the default 0.2 leaves the image 20%
	''' opaque over BackColor.
	''' </summary>
	Private m_sngDisabledAlpha As Single
	''' <summary>
	''' Blends the image toward DisabledColor: 0 keeps the original colors and 1 replaces them with
	''' the solid color.
	''' </summary>
	Private m_sngDisabledFade As Single
	Private m_cDisabledColor As Color

#Region "Properties"
	<System.ComponentModel.Category("Appearance")> _
	<System.ComponentModel.DefaultValue(CType(Nothing, Object))> _
	 Overloads Property Image() As Image
		Get
			Return m_imgImage
		End Get
		Set(ByVal Value As Image)
			m_imgImage = Value
			RedrawBackBuffer()
		End Set
	End Property

	<System.ComponentModel.Category("Behaviour")> _
	<System.ComponentModel.DefaultValue(True)> _
	Overloads Property Tappable() As Boolean
		Get
			Return m_blnTappable
		End Get
		Set(ByVal Value As Boolean)
			If m_blnTappable <> Value Then
				m_blnTappable = Value

				RedrawBackBuffer()
			End If
		End Set
	End Property

	<System.ComponentModel.DefaultValue(0.2F)> _
	<System.ComponentModel.Category("Appearance")> _
	Public Property DisabledAlpha() As Single
		Get
			Return m_sngDisabledAlpha
		End Get
		Set(ByVal value As Single)
			m_sngDisabledAlpha = value
			RedrawBackBuffer()
		End Set
	End Property

	<System.ComponentModel.DefaultValue(1.0F)> _
	<System.ComponentModel.Category("Appearance")> _
	Public Property DisabledFade() As Single
		Get
			Return m_sngDisabledFade
		End Get
		Set(ByVal value As Single)
			m_sngDisabledFade = value
			RedrawBackBuffer()
		End Set
	End Property

	<System.ComponentModel.DefaultValue(GetType(Color), "Control")> _
	<System.ComponentModel.Category("Appearance")> _
	Public Property DisabledColor() As Color
		Get
			Return m_cDisabledColor
		End Get
		Set(ByVal value As Color)
			m_cDisabledColor = value
			RedrawBackBuffer()
		End Set
	End Property

#End Region '  Properties

#Region "Constructor"
	Public Sub New()
		MyBase.New()

		m_blnTappable = True

		m_sngDisabledAlpha = 0.2
		m_sngDisabledFade = 1.0
		m_cDisabledColor = SystemColors.Control

		' Creates the buffer now if the default size is non-empty; otherwise it stays Nothing
		' until a Resize with a positive area.
		If ClientSize.Width > 0 AndAlso ClientSize.Height <> 0 Then
			SyncLock Me
				m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
			End SyncLock
			RedrawBackBuffer()
		End If
	End Sub

	Private Sub ImageTapTarget_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		SyncLock Me
			If Not m_bmpBackBuffer Is Nothing Then
				m_bmpBackBuffer.Dispose()
				m_bmpBackBuffer = Nothing
			End If
			' A zero-sized client area leaves the buffer Nothing, which makes RedrawBackBuffer and
			' OnPaint do nothing.
			If ClientSize.Width > 0 AndAlso ClientSize.Height > 0 Then
				m_bmpBackBuffer = New Bitmap(ClientSize.Width, ClientSize.Height)
			End If
		End SyncLock
		RedrawBackBuffer()
	End Sub

	Private Sub ImageTapTarget_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
		SyncLock Me
			If Not m_bmpBackBuffer Is Nothing Then
				m_bmpBackBuffer.Dispose()
				m_bmpBackBuffer = Nothing
			End If
		End SyncLock

	End Sub
#End Region '  Constructor

#Region "Base Class Overrides"

	''' <summary>
	''' Left empty because OnPaint copies the whole back buffer, which was already cleared to
	''' BackColor.
	''' </summary>
	Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
	End Sub

	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		SyncLock Me
			If Not m_bmpBackBuffer Is Nothing Then
				e.Graphics.DrawImageUnscaled(m_bmpBackBuffer, 0, 0)
			End If
		End SyncLock
	End Sub

	Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
		' While not tappable, clicks are swallowed and no Click event is raised.
		If m_blnTappable Then
			MyBase.OnClick(e)
		End If
	End Sub

#End Region '  Base Class Overrides

	Private Sub RedrawBackBuffer()
		SyncLock Me
			If m_bmpBackBuffer Is Nothing Then Return

			Using g As Graphics = Graphics.FromImage(m_bmpBackBuffer)
				g.Clear(BackColor)

				If Not m_imgImage Is Nothing Then
					Dim iLeft As Integer
					Dim iTop As Integer

					' "/" gives a Double that is rounded to even when assigned, so (100 - 41) / 2
					' = 29.5 becomes 30. An image larger than the client area gets negative
					' offsets and is cropped on both sides.
					iLeft = (ClientSize.Width - m_imgImage.Width) / 2
					iTop = (ClientSize.Height - m_imgImage.Height) / 2

					Using iaAttributes As New ImageAttributes
						If (m_blnTappable) Then
							' With a fade of 0 and an alpha of 1 the matrix is the identity, so
							' the color passed here has no effect.
							iaAttributes.SetColorMatrix(BuildColorMatrix(1.0, 0.0, Color.Black))
						Else
							iaAttributes.SetColorMatrix(BuildColorMatrix(m_sngDisabledAlpha, m_sngDisabledFade, m_cDisabledColor))
						End If

						g.DrawImage(m_imgImage, New Rectangle(iLeft, iTop, m_imgImage.Width, m_imgImage.Height), 0, 0, m_imgImage.Width, m_imgImage.Height, GraphicsUnit.Pixel, iaAttributes)
					End Using '  IA
				End If '  m_imgImage IsNot Nothing

				g.Flush()

			End Using '  g

			' Schedules OnPaint so the freshly drawn buffer reaches the screen.
			Me.Invalidate()

		End SyncLock

	End Sub

	Private Function BuildColorMatrix(ByVal sngAlpha As Single, ByVal sngFade As Single, ByVal cFadeColor As Color)
		Dim cmColorMatrix As New ColorMatrix

		' Each output channel is (1 - fade) times the source channel plus the source alpha times
		' fade times the color channel. For example, fade 0.5, color red 200 and an opaque pixel
		' with red 0.2 give 0.1 + 0.392 = 0.492, while fully transparent pixels get no tint.
		cmColorMatrix.Matrix00 = 1 - sngFade
		cmColorMatrix.Matrix11 = 1 - sngFade
		cmColorMatrix.Matrix22 = 1 - sngFade
		cmColorMatrix.Matrix30 = cFadeColor.R / 255.0F * sngFade
		cmColorMatrix.Matrix31 = cFadeColor.G / 255.0F * sngFade
		cmColorMatrix.Matrix32 = cFadeColor.B / 255.0F * sngFade
		cmColorMatrix.Matrix33 = sngAlpha

		BuildColorMatrix = cmColorMatrix
	End Function

End Class
