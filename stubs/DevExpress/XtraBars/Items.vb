' Stand-in for DevExpress.XtraBars (DevExpress WinForms): bar items, their links, popup menus and the
' events of a click, written from the callers in this repo on plain Windows Forms tool strips.
' Every place that shows an item (ribbon group, quick toolbar, status bar, menu) gets its own
' ToolStripItem ("view"); the item keeps all its views in step with its Caption, Enabled, Visibility,
' Glyph and Down.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars

    ''' <summary>
    ''' Bar items, their links and their popups, drawn on Windows Forms tool strips.
    ''' BarViews.AddLinks turns each link into a view through BarItem.CreateView, which tags the
    ''' view with its link and kind, adds it to Views and removes it again when the view is
    ''' disposed. Every property setter calls UpdateViews, which refreshes each view and refits a
    ''' ribbon group's strip to its items. A click on a view goes to OnLinkClicked: the subclass's
    ''' OnClick runs first, then the item's ItemClick, then the ribbon's. Attach rebuilds each
    ''' drop-down (sub-menu, list, gallery, window list) every time it opens and disposes the
    ''' previous entries first.
    ''' </summary>
    Public Delegate Sub ItemClickEventHandler(ByVal sender As Object, ByVal e As ItemClickEventArgs)
    Public Delegate Sub ListItemClickEventHandler(ByVal sender As Object, ByVal e As ListItemClickEventArgs)

    Public Enum BarItemVisibility
        Always
        Never
        OnlyInCustomizing
        OnlyInRuntime
    End Enum

    Public Enum BarButtonStyle
        [Default]
        Check
        DropDown
        CheckDropDown
    End Enum

    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum

    ''' <summary>Where a view of an item is shown.</summary>
    Friend Enum ViewKind
        Large   ' a ribbon page group
        Small   ' the ribbon's quick toolbar
        Menu    ' a menu or popup
        Status  ' the status bar
    End Enum

    Friend Class ViewTag
        Public ReadOnly Link As BarItemLink
        Public ReadOnly Kind As ViewKind
        Public Sub New(ByVal link As BarItemLink, ByVal kind As ViewKind)
            Me.Link = link
            Me.Kind = kind
        End Sub
    End Class

    ''' <summary>A list that runs an action for every element put in and raises Changed on every change; AddRange as the designers call it.</summary>
    Public Class ChangeCollection(Of T)
        Inherits Collection(Of T)

        Private ReadOnly m_OnAdd As Action(Of T)

        Public Event Changed As EventHandler

        Public Sub New()
        End Sub

        Friend Sub New(ByVal onAdd As Action(Of T))
            m_OnAdd = onAdd
        End Sub

        Public Sub AddRange(ByVal items As IEnumerable(Of T))
            For Each i As T In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            If m_OnAdd IsNot Nothing Then m_OnAdd(item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            MyBase.SetItem(index, item)
            If m_OnAdd IsNot Nothing Then m_OnAdd(item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>One place an item is shown: a ribbon group, toolbar, status bar or menu.</summary>
    Public Class BarItemLink
        Public Sub New(ByVal item As BarItem, ByVal beginGroup As Boolean, ByVal isLinkInMenu As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
            Me.IsLinkInMenu = isLinkInMenu
        End Sub

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
        ''' <summary>True for links of a menu (application menu, popup menu, sub-menu).</summary>
        Public ReadOnly Property IsLinkInMenu As Boolean
    End Class

    Public Class BarItemLinkCollection
        Inherits ChangeCollection(Of BarItemLink)

        Private ReadOnly m_InMenu As Boolean

        Friend Sub New(ByVal inMenu As Boolean)
            m_InMenu = inMenu
        End Sub

        Public Overloads Function Add(ByVal item As BarItem) As BarItemLink
            Return Add(item, False)
        End Function

        Public Overloads Function Add(ByVal item As BarItem, ByVal beginGroup As Boolean) As BarItemLink
            Dim link As New BarItemLink(item, beginGroup, m_InMenu)
            Add(link)
            Return link
        End Function
    End Class

    ''' <summary>A sub-menu entry as BarSubItem.LinksPersistInfo lists it.</summary>
    Public Class LinkPersistInfo
        Public Sub New(ByVal item As BarItem)
            Me.New(item, False)
        End Sub

        Public Sub New(ByVal item As BarItem, ByVal beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub

        Public Property Item As BarItem
        Public Property BeginGroup As Boolean
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As BarItem, ByVal link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Class ListItemClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal index As Integer)
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer
    End Class

    ''' <summary>Helpers that turn links into tool strip items and run drop-downs.</summary>
    Friend Module BarViews

        Friend Sub AddLinks(ByVal items As ToolStripItemCollection, ByVal links As IEnumerable(Of BarItemLink), ByVal kind As ViewKind)
            For Each link As BarItemLink In links
                If link.Item Is Nothing Then Continue For
                If link.BeginGroup AndAlso items.Count > 0 Then items.Add(New ToolStripSeparator())
                items.Add(link.Item.CreateView(link, kind))
            Next
        End Sub

        Friend Sub Clear(ByVal items As ToolStripItemCollection)
            For i As Integer = items.Count - 1 To 0 Step -1
                Dim it As ToolStripItem = items(i)
                items.RemoveAt(i)
                it.Dispose()
            Next
        End Sub

        ''' <summary>The drop-down of owner is filled anew by fill each time it opens.</summary>
        Friend Sub Attach(ByVal owner As ToolStripDropDownItem, ByVal fill As Action(Of ToolStripItemCollection))
            owner.DropDownItems.Add(New ToolStripMenuItem("...")) ' so that the drop-down opens at all
            AddHandler owner.DropDownOpening,
                Sub(s, e)
                    Clear(owner.DropDownItems)
                    fill(owner.DropDownItems)
                    If owner.DropDownItems.Count = 0 Then owner.DropDownItems.Add(New ToolStripMenuItem("(empty)") With {.Enabled = False})
                End Sub
        End Sub

        ''' <summary>Closes the drop-down holding item and every drop-down it opened from.</summary>
        Friend Sub CloseMenus(ByVal item As ToolStripItem)
            Dim dd As ToolStripDropDown = TryCast(item.Owner, ToolStripDropDown)
            While dd IsNot Nothing
                Dim ownerItem As ToolStripItem = dd.OwnerItem
                dd.Close(ToolStripDropDownCloseReason.ItemClicked)
                dd = If(ownerItem Is Nothing, Nothing, TryCast(ownerItem.Owner, ToolStripDropDown))
            End While
        End Sub

        ''' <summary>
        ''' Sizes a ribbon group's strip to its shown items (a tool strip does not grow in height by
        ''' itself under Mono).
        ''' </summary>
        Friend Sub FitStrip(ByVal ts As ToolStrip)
            Dim w As Integer = ts.Padding.Horizontal + 2
            Dim h As Integer = 0
            For Each it As ToolStripItem In ts.Items
                If Not it.Available Then Continue For
                ' Measured here: Mono's preferred item sizes lag behind until the strip is laid out.
                Dim pref As Size = it.Size
                If TypeOf it Is ToolStripSeparator Then
                    pref = New Size(6, 6)
                ElseIf Not TypeOf it Is ToolStripControlHost Then
                    Dim t As Size = If(it.Text = "", Size.Empty, TextRenderer.MeasureText(it.Text, it.Font))
                    Dim i As Size = If(it.Image Is Nothing, Size.Empty, ts.ImageScalingSize)
                    pref = New Size(Math.Max(t.Width, i.Width) + If(TypeOf it Is ToolStripDropDownItem, 22, 8), t.Height + i.Height + 8)
                End If
                w += Math.Max(pref.Width, it.GetPreferredSize(Size.Empty).Width) + it.Margin.Horizontal
                h = Math.Max(h, pref.Height + it.Margin.Vertical)
            Next
            Dim fit As New Size(w, Math.Max(h, 22) + ts.Padding.Vertical + 2)
            If ts.Size <> fit Then ts.Size = fit
        End Sub

        ''' <summary>A long caption split in two lines at the space nearest its middle.</summary>
        Friend Function TwoLines(ByVal text As String) As String
            If text Is Nothing OrElse text.Length <= 12 OrElse text.Contains(vbLf) Then Return text
            Dim best As Integer = -1
            For i As Integer = 0 To text.Length - 1
                If text(i) = " "c AndAlso (best < 0 OrElse Math.Abs(i - text.Length \ 2) < Math.Abs(best - text.Length \ 2)) Then best = i
            Next
            If best < 0 Then Return text
            Return text.Substring(0, best) & vbLf & text.Substring(best + 1)
        End Function

        ''' <summary>
        ''' Keeps a docked bar control outermost (ribbon on top, status bar at the bottom): Windows Forms
        ''' docks the last controls of a parent first, so the control goes to the back whenever its
        ''' parent gets a new control.
        ''' </summary>
        Friend Sub KeepOutermost(ByVal c As Control)
            Dim parent As Control = Nothing
            Dim onAdded As ControlEventHandler = Sub(s, e) If e.Control IsNot c Then c.SendToBack()
            AddHandler c.ParentChanged,
                Sub(s, e)
                    If parent IsNot Nothing Then RemoveHandler parent.ControlAdded, onAdded
                    parent = c.Parent
                    If parent IsNot Nothing Then
                        AddHandler parent.ControlAdded, onAdded
                        c.SendToBack()
                    End If
                End Sub
        End Sub
    End Module

    ''' <summary>Base of every bar item: a command with a caption and glyphs, shown by links.</summary>
    Public Class BarItem
        Inherits Component

        Private m_Caption As String = ""
        Private m_Enabled As Boolean = True
        Private m_Visibility As BarItemVisibility = BarItemVisibility.Always
        Private m_Glyph As Image
        Private m_LargeGlyph As Image
        Private m_ImageIndex As Integer = -1
        Friend m_Ribbon As RibbonControl
        Friend ReadOnly Views As New List(Of ToolStripItem)

        ''' <summary>Raised when a link of this item is clicked, before the ribbon's ItemClick.</summary>
        Public Event ItemClick As ItemClickEventHandler

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property Id As Integer
        Public Property CategoryGuid As Guid
        ''' <summary>
        ''' RibbonStyle is only stored here and no view reads it, so whether an item looks large or
        ''' small depends only on where its link is placed. In DevExpress, RibbonItemStyles decides
        ''' whether a ribbon item shows large, small with text, or small without text.
        ''' </summary>
        Public Property RibbonStyle As RibbonItemStyles = RibbonItemStyles.Default
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public Property Width As Integer

        ''' <summary>The ribbon whose Items hold this item; it hears this item's clicks.</summary>
        Public ReadOnly Property Ribbon As RibbonControl
            Get
                Return m_Ribbon
            End Get
        End Property

        Public Property Caption As String
            Get
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = If(value, "")
                UpdateViews()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
                UpdateViews()
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return m_Visibility
            End Get
            Set(ByVal value As BarItemVisibility)
                m_Visibility = value
                UpdateViews()
            End Set
        End Property

        Public Property Glyph As Image
            Get
                Return m_Glyph
            End Get
            Set(ByVal value As Image)
                m_Glyph = value
                UpdateViews()
            End Set
        End Property

        Public Property LargeGlyph As Image
            Get
                Return m_LargeGlyph
            End Get
            Set(ByVal value As Image)
                m_LargeGlyph = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>An image of the ribbon's Images, used when there is no glyph.</summary>
        Public Property ImageIndex As Integer
            Get
                Return m_ImageIndex
            End Get
            Set(ByVal value As Integer)
                m_ImageIndex = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>Acts as a click on the item outside any menu.</summary>
        Public Sub PerformClick()
            OnLinkClicked(New BarItemLink(Me, False, False))
        End Sub

        ''' <summary>A click on a link: the item's own reaction, then ItemClick of the item and of its ribbon.</summary>
        Friend Sub OnLinkClicked(ByVal link As BarItemLink)
            If Not m_Enabled Then Return
            OnClick(link)
            Dim e As New ItemClickEventArgs(Me, link)
            RaiseEvent ItemClick(Me, e)
            If m_Ribbon IsNot Nothing Then m_Ribbon.RaiseItemClick(e)
        End Sub

        Friend Overridable Sub OnClick(ByVal link As BarItemLink)
        End Sub

        Friend Function CreateView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim v As ToolStripItem = NewView(link, kind)
            v.Tag = New ViewTag(link, kind)
            v.Name = Name
            Views.Add(v)
            AddHandler v.Disposed, Sub(s, e) Views.Remove(v)
            UpdateView(v)
            Return v
        End Function

        Friend Overridable Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim v As ToolStripItem
            If kind = ViewKind.Menu Then v = New ToolStripMenuItem() Else v = New ToolStripButton()
            AddHandler v.Click, Sub(s, e) OnLinkClicked(link)
            Return v
        End Function

        Protected Sub UpdateViews()
            For Each v As ToolStripItem In Views.ToArray()
                UpdateView(v)
                If v.Owner IsNot Nothing AndAlso TypeOf v.Owner.Tag Is RibbonPageGroup Then FitStrip(v.Owner)
            Next
        End Sub

        Friend Overridable Sub UpdateView(ByVal v As ToolStripItem)
            Dim kind As ViewKind = DirectCast(v.Tag, ViewTag).Kind
            v.Enabled = m_Enabled
            v.Visible = m_Visibility = BarItemVisibility.Always OrElse m_Visibility = BarItemVisibility.OnlyInRuntime
            If TypeOf v Is ToolStripControlHost Then Return
            v.Text = If(kind = ViewKind.Large, TwoLines(m_Caption), m_Caption)
            ' Here the tooltip is the plain text from SuperTip.ToString(), or the caption if there
            ' is no SuperTip. DevExpress instead shows a super tip as a formatted tooltip built
            ' from its own parts.
            If kind <> ViewKind.Menu Then v.ToolTipText = If(SuperTip IsNot Nothing, SuperTip.ToString(), m_Caption)
            Dim img As Image = ImageFor(kind)
            v.Image = img
            If kind = ViewKind.Large Then
                v.TextImageRelation = TextImageRelation.ImageAboveText
            ElseIf kind = ViewKind.Small AndAlso img IsNot Nothing Then
                v.DisplayStyle = ToolStripItemDisplayStyle.Image
            End If
        End Sub

        Friend Function ImageFor(ByVal kind As ViewKind) As Image
            Dim img As Image = If(kind = ViewKind.Large, If(m_LargeGlyph, m_Glyph), If(m_Glyph, m_LargeGlyph))
            If img Is Nothing AndAlso m_ImageIndex >= 0 AndAlso m_Ribbon IsNot Nothing Then
                Dim list As ImageList = TryCast(m_Ribbon.Images, ImageList)
                If list IsNot Nothing AndAlso m_ImageIndex < list.Images.Count Then img = list.Images(m_ImageIndex)
            End If
            Return img
        End Function
    End Class

    Public Class BarButtonItem
        Inherits BarItem

        Private m_Down As Boolean

        ''' <summary>Raised whenever Down changes, by a click or by code.</summary>
        Public Event DownChanged As ItemClickEventHandler

        ''' <summary>Check: a click toggles Down. DropDown: the DropDownControl opens from the item.</summary>
        Public Property ButtonStyle As BarButtonStyle = BarButtonStyle.Default
        Public Property DropDownControl As PopupControl
        ''' <summary>With a drop-down: the whole button opens it and a click raises no ItemClick.</summary>
        Public Property ActAsDropDown As Boolean

        Public Property Down As Boolean
            Get
                Return m_Down
            End Get
            Set(ByVal value As Boolean)
                SetDown(value, New BarItemLink(Me, False, False))
            End Set
        End Property

        Private Sub SetDown(ByVal value As Boolean, ByVal link As BarItemLink)
            If m_Down = value Then Return
            m_Down = value
            UpdateViews()
            RaiseEvent DownChanged(Me, New ItemClickEventArgs(Me, link))
        End Sub

        Friend Overrides Sub OnClick(ByVal link As BarItemLink)
            If ButtonStyle = BarButtonStyle.Check OrElse ButtonStyle = BarButtonStyle.CheckDropDown Then SetDown(Not m_Down, link)
        End Sub

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim popup As PopupControl = DropDownControl
            If popup Is Nothing OrElse (ButtonStyle <> BarButtonStyle.DropDown AndAlso ButtonStyle <> BarButtonStyle.CheckDropDown) Then
                Return MyBase.NewView(link, kind)
            End If
            Dim v As ToolStripDropDownItem
            If kind = ViewKind.Menu Then
                v = New ToolStripMenuItem()
                If Not ActAsDropDown Then
                    AddHandler v.Click,
                        Sub(s, e)
                            CloseMenus(v)
                            OnLinkClicked(link)
                        End Sub
                    ' Mono moves a drop-down that does not fit on the right over the item, where it
                    ' takes the item's click: as in the real menu, it opens on the left instead.
                    AddHandler v.DropDown.Opened,
                        Sub(s, e)
                            Dim item As Rectangle = v.Owner.RectangleToScreen(v.Bounds)
                            If v.DropDown.Bounds.IntersectsWith(item) Then v.DropDown.Left = item.Left - v.DropDown.Width
                        End Sub
                End If
            ElseIf ActAsDropDown Then
                v = New ToolStripDropDownButton()
            Else
                Dim split As New ToolStripSplitButton()
                AddHandler split.ButtonClick, Sub(s, e) OnLinkClicked(link)
                v = split
            End If
            Attach(v, AddressOf popup.Fill)
            Return v
        End Function

        Friend Overrides Sub UpdateView(ByVal v As ToolStripItem)
            MyBase.UpdateView(v)
            If TypeOf v Is ToolStripButton Then DirectCast(v, ToolStripButton).Checked = m_Down
            If TypeOf v Is ToolStripMenuItem Then DirectCast(v, ToolStripMenuItem).Checked = m_Down
        End Sub
    End Class

    ''' <summary>A text (and image) shown on a bar or the status bar.</summary>
    Public Class BarStaticItem
        Inherits BarItem

        Public Property AutoSize As BarStaticItemSize = BarStaticItemSize.Content
        Public Property TextAlignment As StringAlignment = StringAlignment.Near

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            If kind = ViewKind.Status Then Return New ToolStripStatusLabel()
            If kind = ViewKind.Menu Then Return New ToolStripMenuItem() With {.Enabled = False}
            Return New ToolStripLabel()
        End Function

        Friend Overrides Sub UpdateView(ByVal v As ToolStripItem)
            MyBase.UpdateView(v)
            v.TextAlign = If(TextAlignment = StringAlignment.Near, ContentAlignment.MiddleLeft,
                             If(TextAlignment = StringAlignment.Center, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight))
            v.ImageAlign = ContentAlignment.MiddleLeft
            v.TextImageRelation = TextImageRelation.ImageBeforeText
            Dim status As ToolStripStatusLabel = TryCast(v, ToolStripStatusLabel)
            If status Is Nothing Then Return
            status.Spring = AutoSize = BarStaticItemSize.Spring
            status.AutoSize = AutoSize <> BarStaticItemSize.None
            If AutoSize = BarStaticItemSize.None Then status.Width = If(Width > 0, Width, 100)
        End Sub
    End Class

    ''' <summary>An editor (from its repository item Edit) on a bar; EditValue is what the user typed.</summary>
    Public Class BarEditItem
        Inherits BarItem

        Private m_EditValue As Object
        Private m_Syncing As Boolean
        Private ReadOnly m_Editors As New List(Of Control)

        Public Event EditValueChanged As EventHandler

        Public Property Edit As RepositoryItem

        Public Property EditValue As Object
            Get
                Return m_EditValue
            End Get
            Set(ByVal value As Object)
                SetValue(value, Nothing)
            End Set
        End Property

        Private Sub SetValue(ByVal value As Object, ByVal source As Control)
            m_EditValue = value
            m_Syncing = True
            Try
                For Each c As Control In m_Editors
                    If c IsNot source Then c.Text = Convert.ToString(value)
                Next
            Finally
                m_Syncing = False
            End Try
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim editor As Control = If(Edit IsNot Nothing, Edit.CreateEditor(), New TextBox())
            editor.Width = If(Width > 0, Width, 100)
            If m_EditValue IsNot Nothing Then editor.Text = Convert.ToString(m_EditValue)
            ' A value the user types comes back as the editor's Text, so EditValue is always a
            ' String after an edit. In DevExpress, EditValue keeps the value type of the
            ' repository item's editor.
            AddHandler editor.TextChanged, Sub(s, e) If Not m_Syncing Then SetValue(editor.Text, editor)
            m_Editors.Add(editor)
            AddHandler editor.Disposed, Sub(s, e) m_Editors.Remove(editor)
            Dim shown As Control = editor
            If kind <> ViewKind.Status AndAlso Caption <> "" Then
                ' The caption stands left of the editor, as on a ribbon.
                Dim lbl As New Label With {.Text = Caption, .AutoSize = True}
                shown = New Panel()
                shown.Controls.Add(lbl)
                shown.Controls.Add(editor)
                editor.Location = New Point(TextRenderer.MeasureText(Caption, lbl.Font).Width + 4, 0)
                lbl.Location = New Point(0, Math.Max(0, (editor.Height - lbl.PreferredHeight) \ 2))
                shown.Size = New Size(editor.Right, editor.Height)
            End If
            Return New ToolStripControlHost(shown) With {.AutoSize = False, .Size = shown.Size}
        End Function
    End Class

    ''' <summary>A drop-down list of Strings; a pick sets ItemIndex and raises ListItemClick.</summary>
    Public Class BarListItem
        Inherits BarItem

        Public ReadOnly Property Strings As New List(Of String)
        Public Property ItemIndex As Integer = -1
        Public Property ShowChecks As Boolean

        Public Event ListItemClick As ListItemClickEventHandler

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim v As ToolStripDropDownItem
            If kind = ViewKind.Menu Then v = New ToolStripMenuItem() Else v = New ToolStripDropDownButton()
            Attach(v, AddressOf FillList)
            Return v
        End Function

        Private Sub FillList(ByVal items As ToolStripItemCollection)
            For i As Integer = 0 To Strings.Count - 1
                Dim index As Integer = i
                Dim mi As New ToolStripMenuItem(Strings(i)) With {.Checked = ShowChecks AndAlso i = ItemIndex}
                AddHandler mi.Click, Sub(s, e) PickIndex(index)
                items.Add(mi)
            Next
        End Sub

        Private Sub PickIndex(ByVal index As Integer)
            ItemIndex = index
            RaiseEvent ListItemClick(Me, New ListItemClickEventArgs(index))
        End Sub
    End Class

    ''' <summary>A sub-menu of the links in LinksPersistInfo.</summary>
    Public Class BarSubItem
        Inherits BarItem

        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim v As ToolStripDropDownItem
            If kind = ViewKind.Menu Then v = New ToolStripMenuItem() Else v = New ToolStripDropDownButton()
            Attach(v, Sub(items) AddLinks(items, LinksPersistInfo.Select(Function(p) New BarItemLink(p.Item, p.BeginGroup, True)), ViewKind.Menu))
            Return v
        End Function
    End Class

    ''' <summary>The list of the MDI child windows of the ribbon's form: a pick activates one.</summary>
    Public Class BarDockingMenuItem
        Inherits BarItem

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim v As ToolStripDropDownItem
            If kind = ViewKind.Menu Then v = New ToolStripMenuItem() Else v = New ToolStripDropDownButton()
            Attach(v, AddressOf FillWindows)
            Return v
        End Function

        Private Sub FillWindows(ByVal items As ToolStripItemCollection)
            Dim form As Form = If(m_Ribbon Is Nothing, Nothing, m_Ribbon.FindForm())
            If form Is Nothing OrElse Not form.IsMdiContainer Then Return
            For Each f As Form In form.MdiChildren
                Dim mi As New ToolStripMenuItem(f.Text) With {.Checked = f Is form.ActiveMdiChild}
                AddHandler mi.Click, Sub(s, e) f.Activate()
                items.Add(mi)
            Next
            If items.Count > 0 Then
                items.Add(New ToolStripSeparator())
                Dim closeAll As New ToolStripMenuItem("Close All Windows")
                AddHandler closeAll.Click,
                    Sub(s, e)
                        For Each f As Form In form.MdiChildren
                            f.Close()
                        Next
                    End Sub
                items.Add(closeAll)
            End If
        End Sub
    End Class

    ''' <summary>A ribbon item opening a gallery; a pick raises GalleryItemClick.</summary>
    Public Class RibbonGalleryBarItem
        Inherits BarItem

        Public ReadOnly Property Gallery As New InRibbonGallery

        Public Event GalleryItemClick As GalleryItemClickEventHandler

        Friend Overrides Function NewView(ByVal link As BarItemLink, ByVal kind As ViewKind) As ToolStripItem
            Dim v As ToolStripDropDownItem
            If kind = ViewKind.Menu Then v = New ToolStripMenuItem() Else v = New ToolStripDropDownButton()
            Attach(v, Sub(items) items.Add(Gallery.CreateHost(AddressOf OnGalleryItemClick)))
            Return v
        End Function

        Private Sub OnGalleryItemClick(ByVal item As GalleryItem)
            RaiseEvent GalleryItemClick(Gallery, New GalleryItemClickEventArgs(Gallery, item))
        End Sub
    End Class

    ''' <summary>Base of what an item can drop down (menus, galleries); ShowPopup shows it alone.</summary>
    Public MustInherit Class PopupControl
        Inherits Component
        Implements ISupportInitialize

        Private m_Menu As ContextMenuStrip

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Ribbon As RibbonControl

        ''' <summary>Puts the popup's content into a drop-down.</summary>
        Friend MustOverride Sub Fill(ByVal items As ToolStripItemCollection)

        Public Sub ShowPopup(ByVal screenPoint As Point)
            If m_Menu Is Nothing Then m_Menu = New ContextMenuStrip()
            Clear(m_Menu.Items)
            Fill(m_Menu.Items)
            m_Menu.Show(screenPoint)
        End Sub

        Public Sub HidePopup()
            If m_Menu IsNot Nothing Then m_Menu.Close()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso m_Menu IsNot Nothing Then m_Menu.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class PopupMenu
        Inherits PopupControl

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public ReadOnly Property ItemLinks As New BarItemLinkCollection(True)

        Friend Overrides Sub Fill(ByVal items As ToolStripItemCollection)
            AddLinks(items, ItemLinks, ViewKind.Menu)
        End Sub
    End Class

End Namespace
