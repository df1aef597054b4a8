' Stand-in for DevExpress.LookAndFeel, DevExpress.Skins, DevExpress.UserSkins, DevExpress.XtraWaitForm
' and DevExpress.XtraSplashScreen (DevExpress WinForms), written from the callers in this repo on
' plain Windows Forms. Skins only keep their names: the windows keep the system look.
Imports DevExpress.Utils

Namespace DevExpress.LookAndFeel

    ''' <summary>The chosen skin name; StyleChanged follows its changes.</summary>
    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel

        Private m_SkinName As String = "DevExpress Style"

        Public Event StyleChanged As EventHandler

        Public Property SkinName As String
            Get
                Return m_SkinName
            End Get
            Set(ByVal value As String)
                If value = m_SkinName Then Return
                m_SkinName = value
                RaiseEvent StyleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub SetSkinStyle(ByVal skinName As String)
            Me.SkinName = skinName
        End Sub
    End Class

End Namespace

Namespace DevExpress.Skins

    Public Class SkinContainer
        Public Sub New(ByVal skinName As String)
            Me.SkinName = skinName
        End Sub

        Public ReadOnly Property SkinName As String
    End Class

    ''' <summary>The known skins (names only).</summary>
    Public Class SkinManager
        Public Shared ReadOnly Property [Default] As New SkinManager

        Public ReadOnly Property Skins As New List(Of SkinContainer) From {
            New SkinContainer("DevExpress Style"), New SkinContainer("Office 2010 Blue"),
            New SkinContainer("Office 2010 Black"), New SkinContainer("Office 2010 Silver"),
            New SkinContainer("Seven"), New SkinContainer("Black"), New SkinContainer("Blue")}

        Public Shared Property FormSkinsEnabled As Boolean
        Public Shared Property MdiFormSkinsEnabled As Boolean

        Public Shared Sub EnableFormSkins()
            FormSkinsEnabled = True
        End Sub

        Public Shared Sub EnableMdiFormSkins()
            MdiFormSkinsEnabled = True
        End Sub

        Friend Sub Add(ByVal skinName As String)
            If Not Skins.Any(Function(s) s.SkinName = skinName) Then Skins.Add(New SkinContainer(skinName))
        End Sub
    End Class

End Namespace

Namespace DevExpress.UserSkins

    ''' <summary>Register adds the seasonal skin names the program picks by date.</summary>
    Public NotInheritable Class BonusSkins
        Private Sub New()
        End Sub

        Public Shared Sub Register()
            For Each n As String In {"Xmas 2008 Blue", "Pumpkin", "Valentine", "Summer 2008", "Springtime",
                                     "Caramel", "Coffee", "Lilian", "Money Twins", "Stardust"}
                DevExpress.Skins.SkinManager.Default.Add(n)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraWaitForm

    ''' <summary>A "please wait" panel: a running marquee bar with a caption and a description.</summary>
    Public Class ProgressPanel
        Inherits UserControl

        Private ReadOnly m_Caption As New Label With {.AutoSize = False, .Dock = DockStyle.Top, .Height = 22, .Text = "Please Wait"}
        Private ReadOnly m_Description As New Label With {.AutoSize = False, .Dock = DockStyle.Top, .Height = 18, .Text = "Loading ..."}
        Private ReadOnly m_Bar As New MarqueeBar With {.Dock = DockStyle.Top, .Height = 16, .Running = True}

        Public Sub New()
            Controls.Add(m_Bar)
            Controls.Add(m_Description)
            Controls.Add(m_Caption)
            Size = New Size(246, 66)
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
        Public ReadOnly Property AppearanceDescription As New AppearanceObject

        Public Property Caption As String
            Get
                Return m_Caption.Text
            End Get
            Set(ByVal value As String)
                m_Caption.Text = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return m_Description.Text
            End Get
            Set(ByVal value As String)
                m_Description.Text = value
            End Set
        End Property

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            m_Bar.Running = Visible
            MyBase.OnVisibleChanged(e)
        End Sub

        Protected Overrides Sub OnCreateControl()
            Appearance.ApplyTo(Me)
            AppearanceCaption.ApplyTo(m_Caption)
            AppearanceDescription.ApplyTo(m_Description)
            MyBase.OnCreateControl()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraSplashScreen

    ''' <summary>A form type meant as a splash screen.</summary>
    Public Class SplashScreen
        Inherits DevExpress.XtraEditors.XtraForm
    End Class

    ''' <summary>
    ''' Shows a new form of splashFormType at once and closes it when parentForm is first shown
    ''' (or closed). ShowForm/CloseForm show and close it by hand.
    ''' </summary>
    Public Class SplashScreenManager
        Private ReadOnly m_ParentForm As Form
        Private ReadOnly m_Type As Type
        Private m_Splash As Form

        Public Sub New(ByVal parentForm As Form, ByVal splashFormType As Type, ByVal useFadeIn As Boolean, ByVal useFadeOut As Boolean)
            m_ParentForm = parentForm
            m_Type = splashFormType
            Me.UseFadeIn = useFadeIn
            Me.UseFadeOut = useFadeOut
            If parentForm IsNot Nothing Then
                AddHandler parentForm.Shown, Sub(s, e) CloseForm()
                AddHandler parentForm.FormClosed, Sub(s, e) CloseForm()
            End If
            ShowForm()
        End Sub

        Public ReadOnly Property UseFadeIn As Boolean
        Public ReadOnly Property UseFadeOut As Boolean

        ''' <summary>The splash form while it is shown.</summary>
        Public ReadOnly Property SplashForm As Form
            Get
                Return m_Splash
            End Get
        End Property

        Public Sub ShowForm()
            If m_Splash IsNot Nothing OrElse m_Type Is Nothing Then Return
            m_Splash = DirectCast(Activator.CreateInstance(m_Type), Form)
            m_Splash.ShowInTaskbar = False
            m_Splash.TopMost = True
            m_Splash.Show()
            m_Splash.Refresh()
        End Sub

        Public Sub CloseForm()
            If m_Splash Is Nothing Then Return
            m_Splash.Close()
            m_Splash.Dispose()
            m_Splash = Nothing
        End Sub
    End Class

End Namespace
