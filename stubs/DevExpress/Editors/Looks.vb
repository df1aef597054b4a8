' Stand-in for DevExpress.LookAndFeel, DevExpress.Skins, DevExpress.UserSkins, DevExpress.XtraWaitForm
' and DevExpress.XtraSplashScreen (DevExpress WinForms), written from the callers in this repo on
' plain Windows Forms. A skin is a few colours: the windows' back colour and the bars' colours.
Imports DevExpress.Skins
Imports DevExpress.Utils

Namespace DevExpress.LookAndFeel

    ''' <summary>The chosen skin name; a change colours the open windows and raises StyleChanged.</summary>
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
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    ' Only XtraForm and RibbonForm windows get the new skin, and only as a back
                    ' colour and tool strip colours; in DevExpress a skin change repaints every
                    ' skinned control.
                    If TypeOf f Is DevExpress.XtraEditors.XtraForm OrElse TypeOf f Is DevExpress.XtraBars.Ribbon.RibbonForm Then Apply(f)
                Next
                RaiseEvent StyleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub SetSkinStyle(ByVal skinName As String)
            Me.SkinName = skinName
        End Sub

        ''' <summary>Gives the forms within c the skin's back colour and its tool strips the bar colours (an unknown skin: the system's).</summary>
        Friend Sub Apply(ByVal c As Control)
            Apply(c, DevExpress.Skins.SkinManager.Default.Skins.FirstOrDefault(Function(s) s.SkinName = m_SkinName))
        End Sub

        Private Shared Sub Apply(ByVal c As Control, ByVal skin As DevExpress.Skins.SkinContainer)
            If TypeOf c Is Form OrElse TypeOf c Is TabPage Then c.BackColor = If(skin Is Nothing, Color.Empty, skin.BackColor)
            Dim bar As ToolStrip = TryCast(c, ToolStrip)
            If bar IsNot Nothing Then
                ' ToolStrip's own BackColor and ForeColor (Mono hides Control's) are the ones it paints with
                bar.BackColor = If(skin Is Nothing, Color.Empty, skin.BarColor)
                bar.ForeColor = If(skin Is Nothing, Control.DefaultForeColor, skin.BarTextColor)
                bar.Renderer = m_BarRenderer
                bar.Invalidate()
            End If
            For Each child As Control In c.Controls
                Apply(child, skin)
            Next
        End Sub

        Private Shared ReadOnly m_BarRenderer As New BarRenderer

        ''' <summary>Paints a bar in its own back colour (Mono's renderers keep theirs) and each item's text within the item.</summary>
        Private Class BarRenderer
            Inherits ToolStripSystemRenderer

            Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
                Dim state = e.Graphics.Save()
                e.Graphics.IntersectClip(New Rectangle(Point.Empty, e.Item.Size))
                MyBase.OnRenderItemText(e)
                e.Graphics.Restore(state)
            End Sub

            Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
                Using b As New SolidBrush(e.ToolStrip.BackColor)
                    e.Graphics.FillRectangle(b, e.AffectedBounds)
                End Using
            End Sub
        End Class
    End Class

End Namespace

Namespace DevExpress.Skins

    ''' <summary>A skin: its name and colours (RGB numbers; dark bars have white text).</summary>
    Public Class SkinContainer
        Friend Sub New(ByVal skinName As String, ByVal back As Integer, ByVal bar As Integer, ByVal darkBar As Boolean)
            Me.SkinName = skinName
            BackColor = Color.FromArgb(255, Color.FromArgb(back))
            BarColor = Color.FromArgb(255, Color.FromArgb(bar))
            BarTextColor = If(darkBar, Color.White, Color.Black)
        End Sub

        Public ReadOnly Property SkinName As String
        Friend ReadOnly BackColor, BarColor, BarTextColor As Color
    End Class

    ''' <summary>The known skins.</summary>
    Public Class SkinManager
        Public Shared ReadOnly Property [Default] As New SkinManager

        Public ReadOnly Property Skins As New List(Of SkinContainer) From {
            New SkinContainer("DevExpress Style", &HF0F0F0, &HDEE2E8, False), New SkinContainer("Office 2010 Blue", &HCFDDEE, &HBBCEE6, False),
            New SkinContainer("Office 2010 Black", &HA0A0A0, &H404040, True), New SkinContainer("Office 2010 Silver", &HE9EDF1, &HD0D4DD, False),
            New SkinContainer("Seven", &HF5F5F5, &HDBE6F4, False), New SkinContainer("Black", &H808080, &H282828, True),
            New SkinContainer("Blue", &HC4DAFA, &HA0C4F5, False)}

        Public Shared Property FormSkinsEnabled As Boolean
        Public Shared Property MdiFormSkinsEnabled As Boolean

        ''' <summary>
        ''' This only sets the flag. In DevExpress, it lets XtraForm windows paint their title bars
        ''' and borders with the skin.
        ''' </summary>
        Public Shared Sub EnableFormSkins()
            FormSkinsEnabled = True
        End Sub

        Public Shared Sub EnableMdiFormSkins()
            MdiFormSkinsEnabled = True
        End Sub

        Friend Sub Add(ByVal skin As SkinContainer)
            If Not Skins.Any(Function(s) s.SkinName = skin.SkinName) Then Skins.Add(skin)
        End Sub
    End Class

End Namespace

Namespace DevExpress.UserSkins

    ''' <summary>Register adds the seasonal skins the program picks by date.</summary>
    Public NotInheritable Class BonusSkins
        Private Sub New()
        End Sub

        Public Shared Sub Register()
            ' This adds ten colour-only skins and skips any name already in the list. In
            ' DevExpress, Register adds the full skins of the bonus skins library.
            For Each skin In {New SkinContainer("Xmas 2008 Blue", &HD7E6FA, &H4B78BE, True), New SkinContainer("Pumpkin", &HFAE1BE, &HE6822B, False),
                              New SkinContainer("Valentine", &HFADCE6, &HDC5A82, True), New SkinContainer("Summer 2008", &HFFF5C8, &HFAC850, False),
                              New SkinContainer("Springtime", &HE1F5D7, &H8CC86E, False), New SkinContainer("Caramel", &HF0E1C8, &HC8A06E, False),
                              New SkinContainer("Coffee", &HE1D2BE, &H78553C, True), New SkinContainer("Lilian", &HEBE8F5, &HBEB4DC, False),
                              New SkinContainer("Money Twins", &HDCE8F5, &H96B4D7, False), New SkinContainer("Stardust", &HC8CDD7, &H5A6478, True)}
                DevExpress.Skins.SkinManager.Default.Add(skin)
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

        ''' <summary>
        ''' The appearances are copied onto the panel and its labels once, when the control is
        ''' created, so later changes to them don't show. In DevExpress, appearance changes take
        ''' effect at once.
        ''' </summary>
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

        ''' <summary>
        ''' Both flags are kept but never used, so the splash form appears and closes without
        ''' fading, unlike DevExpress, which fades it in and out.
        ''' </summary>
        Public ReadOnly Property UseFadeIn As Boolean
        Public ReadOnly Property UseFadeOut As Boolean

        ''' <summary>The splash form while it is shown.</summary>
        Public ReadOnly Property SplashForm As Form
            Get
                Return m_Splash
            End Get
        End Property

        ''' <summary>
        ''' The splash form is shown on the calling thread, with one Refresh so it paints before the
        ''' caller goes on. DevExpress runs splash forms on a thread of their own, whereas this one
        ''' won't repaint while the caller's thread is busy.
        ''' </summary>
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
