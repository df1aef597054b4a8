' Stand-in for DevExpress.Utils (DevExpress WinForms): the shared look types, written from the
' callers in this repo on plain Windows Forms. Looks-only settings are plain properties.
Imports System.ComponentModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum ToolTipType
        [Default]
        Standard
        SuperTip
    End Enum

    Public Enum ToolTipIconType
        None
        Application
        Asterisk
        [Error]
        Exclamation
        Hand
        Information
        Question
        Warning
    End Enum

    ''' <summary>Which values of an AppearanceObject are in use.</summary>
    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseFont As Boolean
    End Class

    ''' <summary>Colours and font of a control part; applied to a WinForms control by ApplyTo.</summary>
    Public Class AppearanceObject
        Public Property BackColor As Color = Color.Empty
        Public Property Font As Font
        Public ReadOnly Property Options As New AppearanceOptions

        ''' <summary>Copies the used values onto a control.</summary>
        Public Sub ApplyTo(ByVal c As Control)
            If Options.UseBackColor AndAlso Not BackColor.IsEmpty Then
                Try
                    c.BackColor = BackColor
                Catch ex As ArgumentException ' a control that refuses transparent colours
                End Try
            End If
            If Options.UseFont AndAlso Font IsNot Nothing Then c.Font = Font
        End Sub
    End Class

    Public Class ToolTipItem
        Public Property Text As String = ""
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    ''' <summary>A tooltip made of title and text items.</summary>
    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of ToolTipItem)

        ''' <summary>The items' texts, one a line.</summary>
        Public Overrides Function ToString() As String
            Return String.Join(vbCrLf, Items.Select(Function(i) i.Text))
        End Function
    End Class

    Public Class ToolTipControllerShowEventArgs
        Inherits EventArgs
        Public Property Title As String = ""
        Public Property ToolTip As String = ""
        Public Property ToolTipImage As Image
        Public Property IconType As ToolTipIconType = ToolTipIconType.None
    End Class

    ''' <summary>
    ''' Shows hints (title, text, image) at a screen point in a small borderless window. A hint goes
    ''' by itself after AutoHideDelay, when the pointer moves off it, or on a press on it, which goes
    ''' on to the window under it.
    ''' </summary>
    Public Class ToolTipController
        Inherits Component

        Private m_Window As HintWindow
        Private WithEvents m_Timer As New Timer

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Rounded As Boolean
        Public Property ShowBeak As Boolean
        Public Property ToolTipType As ToolTipType
        ''' <summary>Milliseconds a hint stays up at most.</summary>
        Public Property AutoHideDelay As Integer = 5000

        Public Function CreateShowArgs() As ToolTipControllerShowEventArgs
            Return New ToolTipControllerShowEventArgs()
        End Function

        ''' <summary>Shows the hint with its top-left corner near the screen point; replaces any shown hint.</summary>
        Public Sub ShowHint(ByVal args As ToolTipControllerShowEventArgs, ByVal screenPoint As Point)
            HideHint()
            Dim icon As Image = args.ToolTipImage
            ' Only Information is given a system icon in this stub, and every other IconType shows
            ' no icon. DevExpress also draws the matching icon for types such as Warning, Error
            ' and Question.
            If icon Is Nothing AndAlso args.IconType = ToolTipIconType.Information Then icon = SystemIcons.Information.ToBitmap()
            m_Window = New HintWindow(Me, args.Title, args.ToolTip, icon)
            m_Window.Location = New Point(screenPoint.X + 12, screenPoint.Y + 12)
            m_Window.Show()
            m_Timer.Interval = Math.Max(1, AutoHideDelay)
            m_Timer.Start()
        End Sub

        Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
            HideHint()
        End Sub

        Public Sub HideHint()
            m_Timer.Stop()
            If m_Window IsNot Nothing Then
                m_Window.Close()
                m_Window.Dispose()
                m_Window = Nothing
            End If
        End Sub

        ''' <summary>The shown hint's title and text (Nothing when no hint is up).</summary>
        Public ReadOnly Property ShownText As String
            Get
                If m_Window Is Nothing Then Return Nothing
                Return m_Window.Title & vbCrLf & m_Window.Body
            End Get
        End Property

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                HideHint()
                m_Timer.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Class HintWindow
            Inherits Form

            Public ReadOnly Title As String
            Public ReadOnly Body As String
            Private ReadOnly m_Owner As ToolTipController

            Public Sub New(ByVal owner As ToolTipController, ByVal title As String, ByVal body As String, ByVal icon As Image)
                m_Owner = owner
                Me.Title = If(title, "")
                Me.Body = If(body, "")
                FormBorderStyle = FormBorderStyle.None
                ShowInTaskbar = False
                StartPosition = FormStartPosition.Manual
                TopMost = True
                BackColor = SystemColors.Info
                ForeColor = SystemColors.InfoText
                Dim pad As Integer = 6
                Dim left As Integer = pad
                Dim pic As PictureBox = Nothing
                If icon IsNot Nothing Then
                    pic = New PictureBox With {.Image = icon, .SizeMode = PictureBoxSizeMode.Zoom,
                        .Location = New Point(pad, pad), .Size = New Size(32, 32)}
                    Controls.Add(pic)
                    left = pad * 2 + 32
                End If
                Dim lblTitle As New Label With {.Text = Me.Title, .AutoSize = True, .Location = New Point(left, pad),
                    .Font = New Font(Font, FontStyle.Bold)}
                Dim lblBody As New Label With {.Text = Me.Body, .AutoSize = True, .MaximumSize = New Size(400, 0)}
                Controls.Add(lblTitle)
                Controls.Add(lblBody)
                lblBody.Location = New Point(left, lblTitle.Bottom + 4)
                Dim w As Integer = Math.Max(lblTitle.Right, lblBody.Right) + pad
                Dim h As Integer = Math.Max(lblBody.Bottom, If(pic Is Nothing, 0, pic.Bottom)) + pad
                ClientSize = New Size(w, h)
                For Each c As Control In Controls.Cast(Of Control)().Concat({Me})
                    AddHandler c.MouseLeave, Sub(s, e) If Not Bounds.Contains(Cursor.Position) Then m_Owner.HideHint()
                    AddHandler c.MouseDown, AddressOf PassPress
                Next
            End Sub

            ''' <summary>A press on the hint closes it and goes on to the innermost control of the program's window under it.</summary>
            Private Sub PassPress(ByVal sender As Object, ByVal e As MouseEventArgs)
                Dim p As Point = Cursor.Position
                m_Owner.HideHint()
                Dim c As Control = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not f.IsMdiChild AndAlso f.Bounds.Contains(p))
                Dim child As Control = c
                While child IsNot Nothing
                    c = child
                    child = c.GetChildAtPoint(c.PointToClient(p), GetChildAtPointSkip.Invisible)
                End While
                If c Is Nothing Then Return
                ' The button-down message (WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_MBUTTONDOWN) as the window gets it
                Dim l As Point = c.PointToClient(p)
                Dim right As Boolean = e.Button = MouseButtons.Right, middle As Boolean = e.Button = MouseButtons.Middle
                Dim m As Message = Message.Create(c.Handle, If(right, &H204, If(middle, &H207, &H201)),
                    New IntPtr(If(right, 2, If(middle, &H10, 1))), New IntPtr(l.Y << 16 Or (l.X And &HFFFF)))
                c.WindowTarget.OnMessage(m)
            End Sub

            Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
                Get
                    Return True
                End Get
            End Property

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                MyBase.OnPaint(e)
                e.Graphics.DrawRectangle(SystemPens.WindowFrame, 0, 0, Width - 1, Height - 1)
            End Sub
        End Class
    End Class

    ''' <summary>An endless "working" bar: a block sliding left to right while Running.</summary>
    Friend Class MarqueeBar
        Inherits Control

        Private ReadOnly m_Timer As New Timer With {.Interval = 40}
        Private m_Pos As Integer

        Public Sub New()
            DoubleBuffered = True
            Size = New Size(100, 16)
            AddHandler m_Timer.Tick, Sub(s, e)
                                         m_Pos = (m_Pos + 4) Mod Math.Max(1, Width + Width \ 3)
                                         Invalidate()
                                     End Sub
        End Sub

        Public Property Running As Boolean
            Get
                Return m_Timer.Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Timer.Enabled = value
                m_Pos = 0
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            If Running Then e.Graphics.FillRectangle(SystemBrushes.Highlight, m_Pos - Width \ 3, 2, Width \ 3, Height - 4)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Drawing
    Public Enum ImageLayoutMode
        [Default]
        Stretch
        ZoomInside
        MiddleCenter
        TopCenter
        BottomCenter
        TopLeft
        BottomLeft
    End Enum
End Namespace
