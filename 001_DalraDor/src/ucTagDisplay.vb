''' <summary>
''' Lists the tags reported by an IRfidReader as rows in the flow panel flpItems, under a header
''' row. Reader events reach WithEvents handlers that call methods which, off the UI thread, re-post
''' themselves with BeginInvoke and then add, remove, repaint or re-threshold the TagDisplay rows
''' whose tag is the same object. Each row paints its ID and a signal meter measured against the
''' reader's threshold, with the best tag in dark green, and every row follows the panel's width.
''' </summary>
Public Class ucTagDisplay
    ''' <summary>
    ''' Fixed pixel heights for rows and header; only their widths follow the panel.
    ''' </summary>
    Private Const ROW_HEIGHT As Integer = 24
    Private Const HEADER_HEIGHT As Integer = 24

    ''' <summary>
    ''' Assigning this WithEvents field moves every Handles subscription below to the new reader,
    ''' and while it is Nothing no tag events arrive; OnTagAdded and OnThresholdUpdated also read
    ''' Threshold from it.
    ''' </summary>
    Private WithEvents m_rRfid As IRfidReader
    Private m_tBestTag As Tag

#Region "Class set-up"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

    Public Property RfidDriver() As IRfidReader
        Get
            Return m_rRfid
        End Get
        Set(value As IRfidReader)
            m_rRfid = value

        End Set
    End Property

    ''' <summary>
    ''' The header goes to child index 0 so the flow layout places it first, above any rows added
    ''' before Load ran.
    ''' </summary>
    Private Sub ucTagDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim thdHeader As New TagDisplayHeader

        'Add header
        flpItems.Controls.Add(thdHeader)
        flpItems.Controls.SetChildIndex(thdHeader, 0)

        ' The header takes the control's width once here; later widths come from
        ' flpItems_SizeChanged.
        thdHeader.Width = Me.ClientSize.Width
        thdHeader.Height = HEADER_HEIGHT
        thdHeader.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

    End Sub

    Private Sub ucTagDisplay_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Clearing the WithEvents field unhooks the reader handlers, so a reader that outlives this
        ' list does not call into it after disposal.
        m_rRfid = Nothing
    End Sub

#Region "RFID events and invocations"
    Private Delegate Sub OnBestTagUpdatedDelegate(tTag As Tag)
    ''' <summary>
    ''' Off the UI thread the call is re-posted with the same tag and returns at once; on the UI
    ''' thread each row is marked best exactly when its tag is this object, compared by reference.
    ''' </summary>
    Private Sub OnBestTagUpdated(tTag As Tag)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New OnBestTagUpdatedDelegate(AddressOf OnBestTagUpdated), New Object() {tTag})
        Else
            m_tBestTag = tTag

            'Update all tags
            For Each ucControl As TagControl In flpItems.Controls
                If TypeOf ucControl Is TagDisplay Then
                    Dim tdItem As TagDisplay = ucControl
                    ' Only rows whose flag must change are assigned, so unchanged rows are not
                    ' repainted.
                    If tdItem.BestTag AndAlso (Not tdItem.TagObject Is tTag) Then
                        tdItem.BestTag = False
                    ElseIf (Not tdItem.BestTag) AndAlso tdItem.TagObject Is tTag Then
                        tdItem.BestTag = True
                    End If
                End If
            Next
        End If

    End Sub

    Private Delegate Sub OnTagAddedDelegate(tTag As Tag)
    ''' <summary>
    ''' The new row copies the reader's threshold when the posted call runs, so m_rRfid must be set
    ''' at that moment; appended after the header, rows keep arrival order.
    ''' </summary>
    Private Sub OnTagAdded(tTag As Tag)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New OnTagAddedDelegate(AddressOf OnTagAdded), New Object() {tTag})
        Else
            Dim tdItem As New TagDisplay(tTag)
            tdItem.Threshold = m_rRfid.Threshold
            flpItems.Controls.Add(tdItem)

            tdItem.Width = Me.ClientSize.Width
            tdItem.Height = ROW_HEIGHT
            tdItem.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        End If

    End Sub

    Private Delegate Sub OnTagRemovedDelegate(tTag As Tag)
    ''' <summary>
    ''' Matches are gathered first and removed afterwards, because removing from flpItems.Controls
    ''' inside its own For Each would change the collection being enumerated; every row for the tag
    ''' goes, duplicates included, and each is disposed as it leaves the panel.
    ''' </summary>
    Private Sub OnTagRemoved(tTag As Tag)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New OnTagRemovedDelegate(AddressOf OnTagRemoved), New Object() {tTag})
        Else
            Dim lstRemoved As New List(Of TagDisplay)

            'Update all tags
            For Each ucControl As TagControl In flpItems.Controls
                If TypeOf ucControl Is TagDisplay AndAlso CType(ucControl, TagDisplay).TagObject Is tTag Then
                    lstRemoved.Add(ucControl)
                End If
            Next

            For Each ucControl As TagDisplay In lstRemoved
                flpItems.Controls.Remove(ucControl)
                ucControl.Dispose()
            Next
        End If
    End Sub

    Private Delegate Sub OnTagUpdatedDelegate(tTag As Tag)
    ''' <summary>
    ''' Only invalidates: the row reads TagID and RSSI from the shared tag object while painting, so
    ''' the reader must have updated that object before raising the event.
    ''' </summary>
    Private Sub OnTagUpdated(tTag As Tag)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New OnTagUpdatedDelegate(AddressOf OnTagUpdated), New Object() {tTag})
        Else
            'Update all tags
            For Each ucControl As TagControl In flpItems.Controls
                If TypeOf ucControl Is TagDisplay AndAlso CType(ucControl, TagDisplay).TagObject Is tTag Then
                    CType(ucControl, TagDisplay).Invalidate()
                End If
            Next
        End If
    End Sub

    Private Delegate Sub OnThresholdUpdatedDelegate()
    Private Sub OnThresholdUpdated()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New OnThresholdUpdatedDelegate(AddressOf OnThresholdUpdated))
        Else
            ' Read once on the UI thread and pushed to every row; each Threshold setter
            ' invalidates its row.
            Dim intThreshold As Integer = m_rRfid.Threshold

            'Update all tags
            For Each ucControl As TagControl In flpItems.Controls
                If TypeOf ucControl Is TagDisplay Then
                    CType(ucControl, TagDisplay).Threshold = intThreshold
                End If
            Next
        End If
    End Sub
#Region "Handlers"

    ''' <summary>
    ''' Thin forwarders: all thread switching happens in the methods they call.
    ''' </summary>
    Private Sub m_rRfid_BestTagUpdated(sender As Object, e As TagEventArgs) Handles m_rRfid.BestTagUpdated
        OnBestTagUpdated(e.Tag)
    End Sub

    Private Sub m_rRfid_TagAdded(sender As Object, e As TagEventArgs) Handles m_rRfid.TagAdded
        OnTagAdded(e.Tag)
    End Sub

    Private Sub m_rRfid_TagRemoved(sender As Object, e As TagEventArgs) Handles m_rRfid.TagRemoved
        OnTagRemoved(e.Tag)
    End Sub

    Private Sub m_rRfid_TagUpdated(sender As Object, e As TagEventArgs) Handles m_rRfid.TagUpdated
        OnTagUpdated(e.Tag)
    End Sub

    Private Sub m_rRfid_ThresholdUpdated(sender As Object, e As EventArgs) Handles m_rRfid.ThresholdUpdated
        OnThresholdUpdated()
    End Sub

    Private Sub flpItems_SizeChanged(sender As Object, e As EventArgs) Handles flpItems.SizeChanged
        ' Every child, header included, takes the panel's client width, which excludes a vertical
        ' scrollbar when one shows.
        For Each ucControl As TagControl In flpItems.Controls
            ucControl.Width = flpItems.ClientSize.Width
        Next
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Common base so the panel's children, header and rows, can be walked with one loop type; it
    ''' adds no members.
    ''' </summary>
    Private MustInherit Class TagControl
        Inherits Control

    End Class

    Private Class TagDisplayHeader
        Inherits TagControl

        Public Sub New()
            MyBase.New()
            ' All drawing goes through OnPaint, with the background step skipped below, so each
            ' paint fills the whole area itself.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
            'Redraw when resized
        End Sub

#Region "Painting methods"
        Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
            'Don’t paint background
        End Sub

        ''' <summary>
        ''' Paints into an off-screen bitmap created from the screen Graphics, then copies it in one
        ''' call so a half-drawn header is never shown.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            'Buffer graphics to prevent flickering
            Using bDoubleBuffer As New Bitmap(ClientSize.Width, ClientSize.Height, e.Graphics)
                'Create a graphics object for it 
                Using gCanvas As Graphics = Graphics.FromImage(bDoubleBuffer)
                    'Draw the control
                    DrawControl(gCanvas)
                    gCanvas.Flush()
                End Using
                'Draw the bitmap on screen
                e.Graphics.DrawImageUnscaled(bDoubleBuffer, 0, 0)
            End Using
        End Sub
        Private Sub DrawControl(gCanvas As Graphics)
            'Draw the background
            Using sbBack As New SolidBrush(Me.BackColor)
                gCanvas.FillRectangle(sbBack, Me.ClientRectangle)
            End Using
            ' The width of 24 "M" characters in the current font is where the second column
            ' starts; rows compute it the same way, so this label sits above their meters.
            Dim szSpacer As SizeF = gCanvas.MeasureString(New String("M"c, 24), Font)
            Using sbLabels As New SolidBrush(Me.ForeColor)
                Using sfFormat As New StringFormat(StringFormatFlags.NoWrap)
                    sfFormat.LineAlignment = StringAlignment.Near
                    sfFormat.Trimming = StringTrimming.None
                    sfFormat.Alignment = StringAlignment.Near

                    Dim rRectangle As New RectangleF(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
                    gCanvas.DrawString("Tag ID", Font, sbLabels, rRectangle, sfFormat)

                    rRectangle = New RectangleF(szSpacer.Width, 0, Me.ClientSize.Width - szSpacer.Width, Me.ClientSize.Height)
                    gCanvas.DrawString("Signal strength", Font, sbLabels, rRectangle, sfFormat)
                End Using
            End Using
        End Sub
#End Region
    End Class

    Private Class TagDisplay
        Inherits TagControl

        Private m_tTag As Tag
        Private m_blnBestTag As Boolean
        ''' <summary>
        ''' Threshold uses the same scale as RSSI and defaults to -60; OnTagAdded replaces it with
        ''' the reader's value.
        ''' </summary>
        Protected m_intThreshold As Integer = -60

        Public Property Threshold() As Integer
            Get
                Return m_intThreshold
            End Get
            Set(value As Integer)
                m_intThreshold = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property TagObject() As Tag
            Get
                Return m_tTag
            End Get
        End Property

        Public Property BestTag() As Boolean
            Get
                Return m_blnBestTag
            End Get
            Set(value As Boolean)
                If m_blnBestTag <> value Then
                    m_blnBestTag = value
                    Invalidate()
                End If
            End Set
        End Property

        Public ReadOnly Property TagID() As String
            Get
                Return m_tTag.TagID
            End Get
        End Property

        Public ReadOnly Property RSSI() As Integer
            Get
                Return m_tTag.RSSI
            End Get
        End Property

        Public Sub New(tTag As Tag)
            MyBase.New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
            'Redraw when resized

            m_tTag = tTag
        End Sub

#Region "Painting methods"
        Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
            'Don’t paint background
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            'Buffer graphics to prevent flickering
            Using bDoubleBuffer As New Bitmap(ClientSize.Width, ClientSize.Height, e.Graphics)
                'Create a graphics object for it 
                Using gCanvas As Graphics = Graphics.FromImage(bDoubleBuffer)
                    'Draw the control
                    DrawControl(gCanvas)
                    gCanvas.Flush()
                End Using
                'Draw the bitmap on screen
                e.Graphics.DrawImageUnscaled(bDoubleBuffer, 0, 0)
            End Using
        End Sub
        Private Sub DrawControl(gCanvas As Graphics)
            'Draw the background
            Using sbBack As New SolidBrush(Me.BackColor)
                gCanvas.FillRectangle(sbBack, Me.ClientRectangle)
            End Using
            Dim szSpacer As SizeF = gCanvas.MeasureString(New String("M"c, 24), Font)
            Dim cForeground As Color = Me.ForeColor
            If m_blnBestTag Then
                cForeground = Color.DarkGreen
            End If
            Using sbLabels As New SolidBrush(cForeground)
                ' NoClip and NoWrap keep a long ID on one line past its rectangle; the meter is
                ' painted afterwards from the spacer onward, so it covers any overflow.
                Using sfFormat As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
                    Dim rRectangle As New RectangleF(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
                    gCanvas.DrawString(m_tTag.TagID, Font, sbLabels, rRectangle, sfFormat)
                End Using
            End Using
            Dim sngStart As Single = szSpacer.Width
            Dim sngWidth As Single = Me.ClientSize.Width - sngStart
            ' RSSI and threshold become fractions by adding 100 and clamping to 0..100: RSSI -45
            ' gives 0.55, -130 gives 0, and the default threshold -60 gives 0.4.
            DrawMeter(gCanvas, New RectangleF(sngStart, 0, sngWidth, Me.ClientSize.Height), CType(Math.Min(Math.Max(100 + m_tTag.RSSI, 0), 100) / 100, Single), CType(Math.Min(Math.Max(100 + Me.m_intThreshold, 0), 100) / 100, Single))
        End Sub


        ''' <summary>
        ''' Splits the bar into three fills from its left edge, clamping both fractions again. With
        ''' a 200-pixel bar, value 0.55 and threshold 0.4, the widths are 110 and 80: blue to 80,
        ''' lime from 80 to 110, dark green to 200. A value below the threshold instead gives blue
        ''' to the value, dark blue to the threshold, dark green beyond.
        ''' </summary>
        Private Sub DrawMeter(gCanvas As Graphics, rRect As RectangleF, sngValue As Single, sngThreshold As Single)
            'Determine full width
            Dim sngWidth As Single = (rRect.Width) * Math.Min(Math.Max(sngValue, 0), 1)
            Dim sngThresholdWidth As Single = (rRect.Width) * Math.Min(Math.Max(sngThreshold, 0), 1)

            'Determine rectangle
            Dim rRectangle As RectangleF

            'If value below threshold, paint value color
            If sngWidth < sngThresholdWidth Then
                'Blue (val)
                Using sbBrush As New SolidBrush(Color.Blue)
                    rRectangle = New RectangleF(rRect.X, rRect.Y, sngWidth, rRect.Height)
                    gCanvas.FillRectangle(sbBrush, rRectangle)
                End Using
                'Dark blue (to threshold)
                Using sbBrush As New SolidBrush(Color.DarkBlue)
                    rRectangle = New RectangleF(rRect.X + sngWidth, rRect.Y, sngThresholdWidth - sngWidth, rRect.Height)
                    gCanvas.FillRectangle(sbBrush, rRectangle)
                End Using
                'Dark green (to maximum width)
                Using sbBrush As New SolidBrush(Color.DarkGreen)
                    rRectangle = New RectangleF(rRect.X + sngThresholdWidth, rRect.Y, rRect.Width - sngThresholdWidth, rRect.Height)
                    gCanvas.FillRectangle(sbBrush, rRectangle)
                End Using
            Else
                'Blue (to threshold)
                Using sbBrush As New SolidBrush(Color.Blue)
                    rRectangle = New RectangleF(rRect.X, rRect.Y, sngThresholdWidth, rRect.Height)
                    gCanvas.FillRectangle(sbBrush, rRectangle)
                End Using
                'Green (above threshold)
                Using sbBrush As New SolidBrush(Color.Lime)
                    ' Equal widths land in this branch, and the lime segment then has zero width.
                    rRectangle = New RectangleF(rRect.X + sngThresholdWidth, rRect.Y, sngWidth - sngThresholdWidth, rRect.Height)
                    gCanvas.FillRectangle(sbBrush, rRectangle)
                End Using
                'Dark green (to maximum width)
                Using sbBrush As New SolidBrush(Color.DarkGreen)
                    rRectangle = New RectangleF(rRect.X + sngWidth, rRect.Y, rRect.Width - sngWidth, rRect.Height)
                    gCanvas.FillRectangle(sbBrush, rRectangle)
                End Using
            End If
        End Sub
#End Region
    End Class
End Class
