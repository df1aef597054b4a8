' Stand-in for the galleries of DevExpress.XtraBars.Ribbon (DevExpress WinForms) and for
' DevExpress.XtraBars.Helpers.SkinHelper, written from the callers in this repo on plain Windows Forms.
' A gallery opens as a drop-down panel of captioned groups of image buttons; a click on a button
' closes the drop-down and raises GalleryItemClick.
Imports System.ComponentModel
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars.Ribbon.Gallery

Namespace DevExpress.XtraBars.Ribbon.Gallery

    Public Enum GalleryScrollMode
        [Default]
        Classic
        Smooth
    End Enum

    Public Enum CheckDrawMode
        [Default]
        ImageAndText
        OnlyImage
        OnlyText
    End Enum

    Public Enum ItemCheckMode
        None
        SingleCheck
        SingleRadio
        Multiple
    End Enum

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Enum GallerySizeMode
        None
        Vertical
        Both
    End Enum

    Public Delegate Sub GalleryItemClickEventHandler(ByVal sender As Object, ByVal e As GalleryItemClickEventArgs)

    Public Class GalleryItemClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal gallery As BaseGallery, ByVal item As GalleryItem)
            Me.Gallery = gallery
            Me.Item = item
        End Sub

        Public ReadOnly Property Gallery As BaseGallery
        Public ReadOnly Property Item As GalleryItem
    End Class

    Public Class GalleryItem
        Public Property Caption As String = ""
        Public Property Tag As Object
        Public Property Image As Image
        ''' <summary>An image of the gallery's Images, used when Image is not set.</summary>
        Public Property ImageIndex As Integer = -1
    End Class

    Public Class GalleryItemGroup
        Public Property Caption As String = ""
        Public Property Tag As Object
        Public ReadOnly Property Items As New ChangeCollection(Of GalleryItem)
    End Class

    ''' <summary>The groups of items a gallery shows and how it shows them.</summary>
    Public Class BaseGallery
        Public ReadOnly Property Groups As New ChangeCollection(Of GalleryItemGroup)
        ''' <summary>An ImageList whose images items show by ImageIndex.</summary>
        Public Property Images As Object
        ''' <summary>The size item images are drawn at (their own size when empty).</summary>
        Public Property ImageSize As Size
        Public Property ShowItemText As Boolean
        Public Property ShowGroupCaption As Boolean = True
        Public Property SizeMode As GallerySizeMode
        Public Property ItemImageLayout As DevExpress.Utils.Drawing.ImageLayoutMode
        Public Property ScrollMode As GalleryScrollMode
        Public Property CheckDrawMode As CheckDrawMode
        Public Property ItemCheckMode As ItemCheckMode

        ''' <summary>The panel is built each time the gallery opens, so updates need no batching.</summary>
        Public Sub BeginUpdate()
        End Sub

        Public Sub EndUpdate()
        End Sub

        Private Function ImageOf(ByVal item As GalleryItem) As Image
            If item.Image IsNot Nothing Then Return item.Image
            Dim list As ImageList = TryCast(Images, ImageList)
            If list IsNot Nothing AndAlso item.ImageIndex >= 0 AndAlso item.ImageIndex < list.Images.Count Then Return list.Images(item.ImageIndex)
            Return Nothing
        End Function

        ''' <summary>A drop-down entry holding the gallery's panel; a button click closes the drop-down and calls click.</summary>
        Friend Function CreateHost(ByVal click As Action(Of GalleryItem)) As ToolStripItem
            Dim font As Font = Control.DefaultFont
            Dim imgSize As Size = ImageSize
            Dim textSize As Size = Size.Empty
            For Each g As GalleryItemGroup In Groups
                For Each it As GalleryItem In g.Items
                    If imgSize.IsEmpty AndAlso ImageOf(it) IsNot Nothing Then imgSize = ImageOf(it).Size
                    If ShowItemText Then
                        Dim t As Size = TextRenderer.MeasureText(it.Caption, font)
                        textSize = New Size(Math.Max(textSize.Width, t.Width), Math.Max(textSize.Height, t.Height))
                    End If
                Next
            Next
            If imgSize.IsEmpty AndAlso textSize.IsEmpty Then imgSize = New Size(32, 32)
            Dim cell As New Size(Math.Min(Math.Max(imgSize.Width, textSize.Width) + 36, 220), imgSize.Height + textSize.Height + 16)
            Dim widest As Integer = If(Groups.Count = 0, 1, Groups.Max(Function(g) g.Items.Count))
            Dim cols As Integer = Math.Max(1, Math.Min(Math.Min(6, widest), 640 \ (cell.Width + 2)))
            Dim inner As Integer = cols * (cell.Width + 2)

            Dim panel As New GalleryPanel With {.AutoScroll = True, .BackColor = SystemColors.Window}
            Dim host As New ToolStripControlHost(panel) With {.AutoSize = False, .Margin = Padding.Empty}
            Dim images As New List(Of Image)
            AddHandler panel.Disposed, Sub(s, e) images.ForEach(Sub(i) i.Dispose())
            Dim height As Integer = 0
            panel.SuspendLayout()
            For Each g As GalleryItemGroup In Groups
                If ShowGroupCaption AndAlso g.Caption <> "" Then
                    Dim lbl As New Label With {.Text = g.Caption, .AutoSize = False, .Size = New Size(inner - 2, 20), .Margin = New Padding(1),
                        .Font = New Font(font, FontStyle.Bold), .BackColor = SystemColors.Control, .TextAlign = ContentAlignment.MiddleLeft}
                    panel.Controls.Add(lbl)
                    panel.SetFlowBreak(lbl, True)
                    height += 22
                End If
                Dim n As Integer = 0
                For Each item As GalleryItem In g.Items
                    Dim b As New Button With {.Size = cell, .Margin = New Padding(1), .FlatStyle = FlatStyle.Flat,
                        .TextImageRelation = TextImageRelation.ImageAboveText, .Text = If(ShowItemText, item.Caption, ""), .Tag = item}
                    b.FlatAppearance.BorderSize = 0
                    Dim img As Image = ImageOf(item)
                    If img IsNot Nothing Then
                        img = New Bitmap(img, imgSize)
                        images.Add(img)
                        b.Image = img
                    End If
                    AddHandler b.Click,
                        Sub(s, e)
                            CloseMenus(host)
                            click(item)
                        End Sub
                    panel.Controls.Add(b)
                    n += 1
                    If n Mod cols = 0 OrElse n = g.Items.Count Then panel.SetFlowBreak(b, True)
                Next
                height += CInt(Math.Ceiling(g.Items.Count / cols)) * (cell.Height + 2)
            Next
            panel.ResumeLayout()
            panel.Size = New Size(inner + SystemInformation.VerticalScrollBarWidth + 4, Math.Max(24, Math.Min(height + 4, 460)))
            host.Size = panel.Size
            Return host
        End Function
    End Class

    ''' <summary>Asks for no more room than it was given (a drop-down sizes its entries by their preferred size).</summary>
    Friend Class GalleryPanel
        Inherits FlowLayoutPanel

        Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
            Return Size
        End Function
    End Class

    Public Class InRibbonGallery
        Inherits BaseGallery
    End Class

    ''' <summary>The gallery of a GalleryDropDown; it is the sender of the drop-down's GalleryItemClick.</summary>
    Public Class InDropDownGallery
        Inherits BaseGallery

        Friend Sub New(ByVal owner As GalleryDropDown)
            GalleryDropDown = owner
        End Sub

        Public ReadOnly Property GalleryDropDown As GalleryDropDown
    End Class

    ''' <summary>A gallery that an item (BarButtonItem.DropDownControl) drops down.</summary>
    Public Class GalleryDropDown
        Inherits PopupControl

        Public Event GalleryItemClick As GalleryItemClickEventHandler

        Public Sub New()
            Gallery = New InDropDownGallery(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
            Gallery = New InDropDownGallery(Me)
        End Sub

        Public ReadOnly Property Gallery As InDropDownGallery

        Friend Overrides Sub Fill(ByVal items As ToolStripItemCollection)
            items.Add(Gallery.CreateHost(AddressOf OnItemClick))
        End Sub

        Private Sub OnItemClick(ByVal item As GalleryItem)
            RaiseEvent GalleryItemClick(Gallery, New GalleryItemClickEventArgs(Gallery, item))
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Helpers

    Public NotInheritable Class SkinHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Fills the item's gallery with the registered skin names (each item's Tag is the name). With
        ''' applyOnClick a pick also makes that skin the default look and feel.
        ''' </summary>
        Public Shared Sub InitSkinGallery(ByVal galleryItem As RibbonGalleryBarItem, ByVal applyOnClick As Boolean, ByVal showGroupCaption As Boolean)
            Dim gallery As BaseGallery = galleryItem.Gallery
            gallery.BeginUpdate()
            gallery.Groups.Clear()
            gallery.ShowItemText = True
            gallery.ShowGroupCaption = showGroupCaption
            Dim group As New GalleryItemGroup With {.Caption = "Skins"}
            For Each skin As DevExpress.Skins.SkinContainer In DevExpress.Skins.SkinManager.Default.Skins
                group.Items.Add(New GalleryItem With {.Caption = skin.SkinName, .Tag = skin.SkinName})
            Next
            gallery.Groups.Add(group)
            gallery.EndUpdate()
            If applyOnClick Then
                AddHandler galleryItem.GalleryItemClick,
                    Sub(s, e) DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = CStr(e.Item.Tag)
            End If
        End Sub
    End Class

End Namespace
