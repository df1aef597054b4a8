' Stand-in for DevExpress.XtraBars.Ribbon (DevExpress WinForms): the ribbon, its pages and groups, the
' application menu and the status bar, written from the callers in this repo on plain Windows Forms.
' The ribbon is a strip (application button + quick toolbar) over a TabControl: one tab a page, one
' GroupBox a group, the group's items on a ToolStrip. An MDI child's ribbon stays in its own window.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars.Ribbon

    <Flags>
    Public Enum RibbonItemStyles
        [Default] = 0
        Large = 1
        SmallWithText = 2
        SmallWithoutText = 4
        All = 7
    End Enum

    Public Enum RibbonMdiMergeStyle
        [Default]
        Always
        Never
        OnlyWhenMaximized
    End Enum

    Public Enum RibbonControlStyle
        [Default]
        Office2007
        Office2010
        Office2013
    End Enum

    ''' <summary>A form, and its MDI windows as they come up, in the colours of the chosen skin.</summary>
    Public Class RibbonForm
        Inherits Form

        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            DevExpress.LookAndFeel.UserLookAndFeel.Default.Apply(Me)
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnMdiChildActivate(ByVal e As EventArgs)
            If ActiveMdiChild IsNot Nothing Then DevExpress.LookAndFeel.UserLookAndFeel.Default.Apply(ActiveMdiChild)
            MyBase.OnMdiChildActivate(e)
        End Sub
    End Class

    Public Class RibbonQuickAccessToolbar
        Friend Sub New()
        End Sub

        Public ReadOnly Property ItemLinks As New BarItemLinkCollection(False)
    End Class

    ''' <summary>The menu of the ribbon's application button.</summary>
    Public Class ApplicationMenu
        Inherits PopupMenu

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class RibbonPageGroup
        Inherits Component

        Private m_Visible As Boolean = True
        Friend Box As Control
        Friend Page As RibbonPage

        Public Sub New()
            AddHandler ItemLinks.Changed, Sub(s, e) If Page IsNot Nothing Then Page.NotifyChanged()
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection(False)

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                If Box IsNot Nothing Then Box.Visible = value
            End Set
        End Property
    End Class

    Public Class RibbonPage
        Inherits Component

        Friend Ribbon As RibbonControl

        Public Sub New()
            Groups = New ChangeCollection(Of RibbonPageGroup)(Sub(g) g.Page = Me)
            AddHandler Groups.Changed, Sub(s, e) NotifyChanged()
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property MergeOrder As Integer
        Public ReadOnly Property Groups As ChangeCollection(Of RibbonPageGroup)

        Friend Sub NotifyChanged()
            If Ribbon IsNot Nothing Then Ribbon.RequestRebuild()
        End Sub
    End Class

    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Header As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.Top}
        Private ReadOnly m_Tabs As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly m_Strips As New List(Of ToolStrip)
        Private m_Initializing As Boolean

        ''' <summary>Raised for a click on any item of this ribbon: its pages, toolbar, menus, popups and status bar.</summary>
        Public Event ItemClick As ItemClickEventHandler

        Public Sub New()
            Items = New ChangeCollection(Of BarItem)(Sub(i) i.m_Ribbon = Me)
            Pages = New ChangeCollection(Of RibbonPage)(Sub(p) p.Ribbon = Me)
            AddHandler Pages.Changed, Sub(s, e) RequestRebuild()
            AddHandler Toolbar.ItemLinks.Changed, Sub(s, e) RequestRebuild()
            Dock = DockStyle.Top
            Height = 140
            Controls.Add(m_Tabs)
            Controls.Add(m_Header)
            KeepOutermost(Me)
        End Sub

        Public ReadOnly Property Items As ChangeCollection(Of BarItem)
        Public ReadOnly Property Pages As ChangeCollection(Of RibbonPage)
        ''' <summary>Pages merged in from an MDI child's ribbon: none, child ribbons stay in their windows.</summary>
        Public ReadOnly Property MergedPages As New ChangeCollection(Of RibbonPage)
        Public ReadOnly Property RepositoryItems As New ChangeCollection(Of RepositoryItem)
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar
        ''' <summary>
        ''' This item is not put on any strip or wired to any handler, so nothing here collapses the
        ''' ribbon, unlike the DevExpress item of this name, which minimizes it.
        ''' </summary>
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        Public Property ApplicationButtonDropDownControl As PopupControl
        Public Property ApplicationButtonText As String = "File"
        Public Property ApplicationCaption As String = ""
        ''' <summary>An ImageList whose images items show by ImageIndex.</summary>
        Public Property Images As Object
        Public Property MaxItemId As Integer
        Public Property MdiMergeStyle As RibbonMdiMergeStyle
        ''' <summary>
        ''' Stored only: the ribbon looks the same for every style, unlike DevExpress, where this
        ''' style changes the ribbon's look and layout.
        ''' </summary>
        Public Property RibbonStyle As RibbonControlStyle
        Public Property ShowApplicationButton As DefaultBoolean = DefaultBoolean.Default
        Public Property StatusBar As RibbonStatusBar

        Public Property SelectedPage As RibbonPage
            Get
                Return If(m_Tabs.SelectedTab Is Nothing, Nothing, TryCast(m_Tabs.SelectedTab.Tag, RibbonPage))
            End Get
            Set(ByVal value As RibbonPage)
                For Each tp As TabPage In m_Tabs.TabPages
                    If tp.Tag Is value Then m_Tabs.SelectedTab = tp
                Next
            End Set
        End Property

        Friend Sub RaiseItemClick(ByVal e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            Rebuild()
        End Sub

        Friend Sub RequestRebuild()
            If Not m_Initializing Then Rebuild()
        End Sub

        ''' <summary>Makes the strips, tabs and group boxes anew from the pages, groups and links.</summary>
        Private Sub Rebuild()
            Dim selected As RibbonPage = SelectedPage
            Clear(m_Header.Items)
            Dim menu As PopupControl = ApplicationButtonDropDownControl
            If menu IsNot Nothing AndAlso ShowApplicationButton <> DefaultBoolean.False Then
                Dim appButton As New ToolStripDropDownButton(ApplicationButtonText) With {.Name = "ApplicationButton", .ShowDropDownArrow = False}
                Attach(appButton, AddressOf menu.Fill)
                m_Header.Items.Add(appButton)
                If Toolbar.ItemLinks.Count > 0 Then m_Header.Items.Add(New ToolStripSeparator())
            End If
            AddLinks(m_Header.Items, Toolbar.ItemLinks, ViewKind.Small)
            m_Header.Visible = m_Header.Items.Count > 0

            For Each ts As ToolStrip In m_Strips
                Clear(ts.Items)
            Next
            m_Strips.Clear()
            Dim oldPages As TabPage() = m_Tabs.TabPages.Cast(Of TabPage)().ToArray()
            m_Tabs.TabPages.Clear()
            For Each tp As TabPage In oldPages
                tp.Dispose()
            Next
            For Each page As RibbonPage In Pages
                Dim tp As New TabPage(page.Text) With {.Tag = page}
                Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .AutoScroll = True}
                For Each group As RibbonPageGroup In page.Groups
                    Dim box As New GroupBox With {.Text = group.Text, .Visible = group.Visible, .Margin = New Padding(2, 0, 2, 0)}
                    Dim ts As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .AutoSize = False,
                        .CanOverflow = False, .ImageScalingSize = New Size(32, 32), .Location = New Point(3, 15), .Tag = group}
                    AddLinks(ts.Items, group.ItemLinks, ViewKind.Large)
                    box.Controls.Add(ts)
                    AddHandler ts.SizeChanged,
                        Sub(s, e)
                            box.Size = New Size(ts.Width + 8, ts.Height + 20)
                            FitHeight()
                        End Sub
                    FitStrip(ts)
                    box.Size = New Size(ts.Width + 8, ts.Height + 20)
                    group.Box = box
                    m_Strips.Add(ts)
                    flow.Controls.Add(box)
                Next
                tp.Controls.Add(flow)
                m_Tabs.TabPages.Add(tp)
            Next
            If selected IsNot Nothing Then SelectedPage = selected
            FitHeight()
            If StatusBar IsNot Nothing Then StatusBar.Rebuild()
        End Sub

        ''' <summary>The ribbon is as tall as its tallest group, whatever height the designer gave it.</summary>
        Private Sub FitHeight()
            Dim boxHeight As Integer = 60
            For Each ts As ToolStrip In m_Strips
                boxHeight = Math.Max(boxHeight, ts.Height + 20 + ts.Parent.Margin.Vertical)
            Next
            Dim tabsFrame As Integer = Math.Max(24, m_Tabs.Height - m_Tabs.DisplayRectangle.Height)
            Height = If(m_Header.Visible, m_Header.Height, 0) + tabsFrame + boxHeight + SystemInformation.HorizontalScrollBarHeight + 2
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each ts As ToolStrip In m_Strips
                    Clear(ts.Items)
                Next
                Clear(m_Header.Items)
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>The status bar: a StatusStrip showing the links of ItemLinks.</summary>
    Public Class RibbonStatusBar
        Inherits StatusStrip

        Public Sub New()
            AddHandler ItemLinks.Changed, Sub(s, e) Rebuild()
            AutoSize = False ' Mono would grow it to fill the form
            Height = 24
            KeepOutermost(Me)
        End Sub

        Public ReadOnly Property ItemLinks As New BarItemLinkCollection(False)
        Public Property Ribbon As RibbonControl

        Friend Sub Rebuild()
            Clear(Items)
            AddLinks(Items, ItemLinks, ViewKind.Status)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Clear(Items)
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
