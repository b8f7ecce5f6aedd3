''' <summary>
''' A Windows Forms control that draws a vertical list of status rows, each made of a 16x16 icon and
''' a line of text whose style follows the item's state. Items are held in a collection that sets
''' the control as each added item's owner. After that, changing an item's State or Text invalidates
''' the owner, so the next paint shows the change. Each paint clears the client area and lays rows
''' out top to bottom at a fixed pitch. Nothing scrolls, so rows below the client height are
''' clipped.
''' </summary>
Public Class CompletionList
    Inherits Control

    ''' <summary>
    ''' Row pitch is ITEM_HEIGHT plus ITEM_SEPARATOR, so item x starts at y = x * 22; for example,
    ''' the third item (x = 2) starts at y = 44.
    ''' </summary>
    Const ITEM_HEIGHT As Int32 = 16
    Const ITEM_SEPARATOR As Int32 = 6

    Private m_clicItems As CompletionListItemCollection

    ''' <summary>
    ''' Content visibility makes the designer serialize the items inside this read-only collection
    ''' instead of trying to assign the property.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Items() As CompletionListItemCollection
        Get
            Return m_clicItems
        End Get
    End Property

    Public Sub New()
        ' UserPaint with double buffering and AllPaintingInWmPaint keeps all drawing in OnPaint
        ' without flicker, and ResizeRedraw repaints on resize because each row's width comes from
        ' ClientSize.
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        m_clicItems = New CompletionListItemCollection(Me)
    End Sub

    ''' <summary>
    ''' Background painting is skipped because OnPaint already fills the whole area with BackColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        'Overriden to cancel background painting
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.Clear(BackColor)

        For x As Int32 = 0 To m_clicItems.Count - 1
            ' The integer Rectangle widens to the RectangleF that DrawItem expects.
            DrawItem(e.Graphics, New Rectangle(0, x * ITEM_HEIGHT + x * ITEM_SEPARATOR, ClientSize.Width, ITEM_HEIGHT), m_clicItems.Item(x))
        Next
    End Sub

    ''' <summary>
    ''' The icon sits at the row's left edge, and the text starts 22 px in (16 for the icon plus a 6
    ''' px gap), centred vertically and kept to one line. A state outside these three cases draws
    ''' nothing for that row.
    ''' </summary>
    Private Sub DrawItem(ByVal gCanvas As Graphics, ByVal rRect As RectangleF, ByVal cliItem As CompletionListItem)
        Select Case cliItem.State
            Case CompletionListItemState.Incomplete
                gCanvas.DrawImage(My.Resources.Pending, rRect.X, rRect.Y, 16, 16)
                Using sbErase As New SolidBrush(Color.Gray)
                    Using sfFormat As New StringFormat(StringFormatFlags.NoWrap)
                        sfFormat.LineAlignment = StringAlignment.Center
                        gCanvas.DrawString(cliItem.Text, Font, sbErase, New RectangleF(rRect.X + 16 + 6, rRect.Y, rRect.Width - 16 - 6, rRect.Height), sfFormat)
                    End Using
                End Using
            Case CompletionListItemState.Current
                gCanvas.DrawImage(My.Resources.Current, rRect.X, rRect.Y, 16, 16)
                Using sbBlack As New SolidBrush(Color.Black)
                    ' The bold font is created and disposed on every paint of the current item.
                    Using fFont As New Font(Font, System.Drawing.FontStyle.Bold)
                        Using sfFormat As New StringFormat(StringFormatFlags.NoWrap)
                            sfFormat.LineAlignment = StringAlignment.Center
                            gCanvas.DrawString(cliItem.Text, fFont, sbBlack, New RectangleF(rRect.X + 16 + 6, rRect.Y, rRect.Width - 16 - 6, rRect.Height), sfFormat)
                        End Using
                    End Using
                End Using
            Case CompletionListItemState.Complete
                gCanvas.DrawImage(My.Resources.Complete, rRect.X, rRect.Y, 16, 16)
                Using sbBlack As New SolidBrush(Color.Black)
                    Using sfFormat As New StringFormat(StringFormatFlags.NoWrap)
                        sfFormat.LineAlignment = StringAlignment.Center
                        gCanvas.DrawString(cliItem.Text, Font, sbBlack, New RectangleF(rRect.X + 16 + 6, rRect.Y, rRect.Width - 16 - 6, rRect.Height), sfFormat)
                    End Using
                End Using
        End Select
    End Sub
End Class

''' <summary>
''' An item with no owner simply stores its values; once the collection sets an owner, each State or
''' Text change asks that control to repaint.
''' </summary>
Public Class CompletionListItem
    Private m_clOwner As CompletionList
    Private m_clisState As CompletionListItemState
    Private m_strText As String

    Public Property Owner() As CompletionList
        Get
            Return m_clOwner
        End Get
        Set(ByVal value As CompletionList)
            m_clOwner = value
        End Set
    End Property

    Public Property State() As CompletionListItemState
        Get
            Return m_clisState
        End Get
        Set(ByVal Value As CompletionListItemState)
            m_clisState = Value

            If Not (m_clOwner Is Nothing) Then
                m_clOwner.Invalidate()
            End If
        End Set
    End Property

    Public Property Text() As String
        Get
            Return m_strText
        End Get
        Set(ByVal Value As String)
            m_strText = Value

            If Not (m_clOwner Is Nothing) Then
                m_clOwner.Invalidate()
            End If
        End Set
    End Property
End Class

Public Class CompletionListItemCollection
    Inherits System.Collections.CollectionBase

    Private m_clOwner As CompletionList

    Public Sub New(ByVal clOwner As CompletionList)
        m_clOwner = clOwner
    End Sub

    ''' <summary>
    ''' The setter clears the owner of the item being replaced before attaching the new one, so the
    ''' old item stops repainting this control.
    ''' </summary>
    Default Public Property Item(ByVal intIndex As Int32) As CompletionListItem
        Get
            Return DirectCast(List.Item(intIndex), CompletionListItem)
        End Get
        Set(ByVal Value As CompletionListItem)
            DirectCast(List.Item(intIndex), CompletionListItem).Owner = Nothing
            Value.Owner = m_clOwner
            List.Item(intIndex) = Value

            m_clOwner.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Returns the index assigned by the underlying list.
    ''' </summary>
    Public Function Add(ByVal value As CompletionListItem) As Int32
        value.Owner = m_clOwner
        Add = List.Add(value)

        m_clOwner.Invalidate()
    End Function

    ''' <summary>
    ''' Owners are set one item at a time, but the control is invalidated only once, after the whole
    ''' array has been added.
    ''' </summary>
    Public Sub AddRange(ByVal value() As CompletionListItem)
        For Each cliItem As CompletionListItem In value
            cliItem.Owner = m_clOwner
            List.Add(cliItem)
        Next

        m_clOwner.Invalidate()
    End Sub

    Public Function IndexOf(ByVal value As CompletionListItem) As Int32
        Return List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Int32, ByVal value As CompletionListItem)
        value.Owner = m_clOwner
        List.Insert(index, value)

        m_clOwner.Invalidate()
    End Sub

    Public Sub Remove(ByVal value As CompletionListItem)
        List.Remove(value)
        ' The owner is cleared after removal, so later edits to this item no longer repaint the
        ' control.
        value.Owner = Nothing

        m_clOwner.Invalidate()
    End Sub

    Public Function Contains(ByVal value As CompletionListItem) As Boolean
        Return List.Contains(value)
    End Function
End Class
