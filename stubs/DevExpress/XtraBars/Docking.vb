' Stand-in for DevExpress.XtraBars.Docking and DevExpress.XtraBars.Docking2010 (DevExpress WinForms),
' written from the callers in this repo on plain Windows Forms. A dock panel is a captioned Panel
' docked to a side of its manager's form, shown and hidden by its Visibility. The document manager
' leaves MDI children as plain MDI windows.
Imports System.ComponentModel
Imports DevExpress.XtraBars.Ribbon

Namespace DevExpress.XtraBars.Docking

    Public Enum DockingStyle
        Float
        Top
        Bottom
        Left
        Right
        Fill
    End Enum

    Public Enum DockVisibility
        Visible
        Hidden
        AutoHide
    End Enum

    ''' <summary>Puts its panels on Form (when both are known and initialization is over).</summary>
    Public Class DockManager
        Inherits Component
        Implements ISupportInitialize

        Private m_Form As ContainerControl
        Private m_Initializing As Boolean

        Public Sub New()
            HiddenPanels = New ChangeCollection(Of DockPanel)(AddressOf Place)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property HiddenPanels As ChangeCollection(Of DockPanel)
        Public ReadOnly Property TopZIndexControls As New ChangeCollection(Of String)

        Public Property Form As ContainerControl
            Get
                Return m_Form
            End Get
            Set(ByVal value As ContainerControl)
                m_Form = value
                PlaceAll()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            PlaceAll()
        End Sub

        Private Sub PlaceAll()
            For Each p As DockPanel In HiddenPanels
                Place(p)
            Next
        End Sub

        ''' <summary>
        ''' Adds the panel to the form, docked inside the ribbon and status bar but outside the rest
        ''' (Windows Forms docks the last controls first).
        ''' </summary>
        Private Sub Place(ByVal p As DockPanel)
            If m_Form Is Nothing OrElse m_Initializing OrElse p.Parent Is m_Form Then Return
            m_Form.Controls.Add(p)
            p.SendToBack()
            For Each c As Control In m_Form.Controls.Cast(Of Control)().ToArray()
                If TypeOf c Is RibbonControl OrElse TypeOf c Is RibbonStatusBar Then c.SendToBack()
            Next
        End Sub
    End Class

    ''' <summary>The client area of a dock panel.</summary>
    Public Class ControlContainer
        Inherits Panel
    End Class

    ''' <summary>A panel with a caption bar (Text, and a close button that hides it).</summary>
    Public Class DockPanel
        Inherits Panel

        Private ReadOnly m_Caption As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft,
            .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText}
        Private m_Visibility As DockVisibility = DockVisibility.Visible
        Private m_Dock As DockingStyle = DockingStyle.Float

        Public Sub New()
            BorderStyle = BorderStyle.FixedSingle
            Dim bar As New Panel With {.Dock = DockStyle.Top, .Height = 22}
            Dim close As New Button With {.Text = "x", .Dock = DockStyle.Right, .Width = 22, .FlatStyle = FlatStyle.Flat}
            AddHandler close.Click, Sub(s, e) Hide()
            bar.Controls.Add(m_Caption)
            bar.Controls.Add(close)
            Controls.Add(bar)
        End Sub

        Public Property ID As Guid
        Public Property OriginalSize As Size
        Public Property SavedDock As DockingStyle
        Public Property SavedIndex As Integer

        Public Shadows Property Dock As DockingStyle
            Get
                Return m_Dock
            End Get
            Set(ByVal value As DockingStyle)
                m_Dock = value
                ' Float becomes DockStyle.None, so a floating panel stays inside its parent
                ' control in this stub. DevExpress moves a floating panel into its own float
                ' window.
                MyBase.Dock = If(value = DockingStyle.Top, DockStyle.Top, If(value = DockingStyle.Bottom, DockStyle.Bottom,
                    If(value = DockingStyle.Left, DockStyle.Left, If(value = DockingStyle.Right, DockStyle.Right,
                    If(value = DockingStyle.Fill, DockStyle.Fill, DockStyle.None)))))
            End Set
        End Property

        Public Property Visibility As DockVisibility
            Get
                Return m_Visibility
            End Get
            Set(ByVal value As DockVisibility)
                m_Visibility = value
                ' AutoHide leaves the panel fully visible in this stub, just as Visible does.
                ' DevExpress collapses an auto-hidden panel to a tab on the form's edge and slides
                ' it out on demand.
                MyBase.Visible = value <> DockVisibility.Hidden
            End Set
        End Property

        Public Shadows Sub Show()
            Visibility = DockVisibility.Visible
        End Sub

        Public Shadows Sub Hide()
            Visibility = DockVisibility.Hidden
        End Sub

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                If m_Caption IsNot Nothing Then m_Caption.Text = value
            End Set
        End Property

        ''' <summary>The client area fills what the caption bar leaves.</summary>
        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is ControlContainer Then
                e.Control.Dock = DockStyle.Fill
                e.Control.BringToFront()
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views

    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views.Tabbed

    Public Class TabbedDocumentProperties
        Public Property UseFormIconAsDocumentImage As Boolean
    End Class

    Public Class LoadingIndicatorProperties
        Public Property Caption As String = ""
    End Class

    Public Class TabbedView
        Inherits BaseView

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public ReadOnly Property DocumentProperties As New TabbedDocumentProperties
        Public ReadOnly Property LoadingIndicatorProperties As New LoadingIndicatorProperties
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010

    ''' <summary>Knows the MDI parent and its view; the MDI children stay plain MDI windows.</summary>
    Public Class DocumentManager
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property MdiParent As Form
        Public Property MenuManager As Object
        Public Property View As Views.BaseView
        Public ReadOnly Property ViewCollection As New ChangeCollection(Of Views.BaseView)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
