' Stand-in for DevExpress.XtraEditors (DevExpress WinForms): forms, buttons, labels and the data
' editors of this program, written from the callers in this repo on plain Windows Forms controls.
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum ImageLocation
        [Default]
        MiddleCenter
        MiddleLeft
        MiddleRight
        TopCenter
        BottomCenter
    End Enum

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    ''' <summary>A form in the colours of the chosen skin.</summary>
    Public Class XtraForm
        Inherits Form

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            DevExpress.LookAndFeel.UserLookAndFeel.Default.Apply(Me)
            MyBase.OnLoad(e)
        End Sub
    End Class

    ''' <summary>A UserControl whose Appearance is applied when it is created.</summary>
    Public Class XtraUserControl
        Inherits UserControl

        Public ReadOnly Property Appearance As New AppearanceObject

        Protected Overrides Sub OnCreateControl()
            Appearance.ApplyTo(Me)
            MyBase.OnCreateControl()
        End Sub
    End Class

    Public NotInheritable Class XtraMessageBox
        Private Sub New()
        End Sub

        Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String,
                                    ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
            ' Mono's drawing isn't thread-safe (a box drawn on a worker thread crashes it): a box
            ' asked for on another thread is shown on its owner's thread
            Dim c = TryCast(owner, Control)
            ' Shows a plain WinForms MessageBox, not the skinned message form DevExpress draws.
            If c IsNot Nothing AndAlso c.InvokeRequired Then Return CType(c.Invoke(New Func(Of DialogResult)(Function() MessageBox.Show(owner, text, caption, buttons, icon))), DialogResult)
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function

    End Class

    ''' <summary>A Button that puts its image before its text; ToolTip shows on hover.</summary>
    Public Class SimpleButton
        Inherits Button

        Private Shared ReadOnly s_Tips As New ToolTip
        Private m_ToolTip As String = ""
        Private m_ImageLocation As ImageLocation

        Public Sub New()
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub

        Public Property ToolTip As String
            Get
                Return m_ToolTip
            End Get
            Set(ByVal value As String)
                m_ToolTip = value
                s_Tips.SetToolTip(Me, value)
            End Set
        End Property

        Public Property ImageLocation As ImageLocation
            Get
                Return m_ImageLocation
            End Get
            Set(ByVal value As ImageLocation)
                m_ImageLocation = value
                ' Only MiddleCenter changes the layout in this stub; any other value is just
                ' stored and the image stays before the text, while DevExpress puts the image
                ' where the value says, e.g. right of the text for MiddleRight.
                If value = ImageLocation.MiddleCenter Then
                    TextImageRelation = TextImageRelation.Overlay
                    ImageAlign = ContentAlignment.MiddleCenter
                End If
            End Set
        End Property
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A Label that sizes itself to its text unless AutoSizeMode is None.</summary>
    Public Class LabelControl
        Inherits Label

        Private m_AutoSizeMode As LabelAutoSizeMode

        Public Sub New()
            AutoSize = True
        End Sub

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return m_AutoSizeMode
            End Get
            Set(ByVal value As LabelAutoSizeMode)
                m_AutoSizeMode = value
                ' Horizontal and Vertical both just turn AutoSize on here, so text never wraps; in
                ' DevExpress, Vertical keeps the width and wraps the text, growing the height.
                AutoSize = (value <> LabelAutoSizeMode.None)
            End Set
        End Property
    End Class

    ''' <summary>A ProgressBar whose EditValue is the position (a percent here).</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar

        Public ReadOnly Property Properties As New RepositoryItemProgressBar

        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(ByVal v As Object)
                Dim n As Integer = If(v Is Nothing OrElse IsDBNull(v), Minimum, Convert.ToInt32(v))
                Value = Math.Max(Minimum, Math.Min(Maximum, n))
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Base of the data editors: a UserControl hosting one plain WinForms control (Inner), with
    ''' Properties (a repository item), EditValue and EditValueChanged.
    ''' </summary>
    Public MustInherit Class BaseEdit
        Inherits UserControl

        Private ReadOnly m_Properties As RepositoryItem

        Protected Sub New(ByVal properties As RepositoryItem, ByVal inner As Control)
            m_Properties = properties
            Me.Inner = inner
            inner.Dock = DockStyle.Fill
            Controls.Add(inner)
            Size = New Size(100, 20)
            AddHandler properties.PropertiesChanged, Sub(s, e) OnPropertiesChanged()
        End Sub

        ''' <summary>The WinForms control doing the editing.</summary>
        Public ReadOnly Property Inner As Control

        Public ReadOnly Property Properties As RepositoryItem
            Get
                Return m_Properties
            End Get
        End Property

        Public MustOverride Property EditValue As Object

        Public Event EditValueChanged As EventHandler

        Protected Overridable Sub OnEditValueChanged()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnPropertiesChanged()
        End Sub

        Protected Overrides Sub OnCreateControl()
            m_Properties.Appearance.ApplyTo(Me)
            MyBase.OnCreateControl()
        End Sub
    End Class

    ''' <summary>A TextBox editor; EditValue is its text.</summary>
    Public Class TextEdit
        Inherits BaseEdit

        Public Sub New()
            Me.New(New RepositoryItemTextEdit, New TextBox)
        End Sub

        Protected Sub New(ByVal properties As RepositoryItem, ByVal inner As Control)
            MyBase.New(properties, inner)
            AddHandler inner.TextChanged, Sub(s, e) OnInnerTextChanged()
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemTextEdit)
            End Get
        End Property

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return If(Inner Is Nothing, "", Inner.Text) ' Nothing while the base constructor runs
            End Get
            Set(ByVal value As String)
                If Inner IsNot Nothing Then Inner.Text = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' EditValue is always the text here: Nothing or DBNull reads back as an empty string, and
        ''' a number set reads back as a string, whereas DevExpress's EditValue keeps the object
        ''' that was set.
        ''' </summary>
        Public Overrides Property EditValue As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing OrElse IsDBNull(value), "", Convert.ToString(value))
            End Set
        End Property

        Private m_LastText As String = ""

        ''' <summary>Raises TextChanged and EditValueChanged once per new text.</summary>
        Protected Overridable Sub OnInnerTextChanged()
            If Text = m_LastText Then Return
            m_LastText = Text
            OnTextChanged(EventArgs.Empty)
            OnEditValueChanged()
        End Sub
    End Class

    ''' <summary>A multi-line TextEdit.</summary>
    Public Class MemoEdit
        Inherits TextEdit

        Public Sub New()
            MyBase.New(New RepositoryItemMemoEdit, New TextBox With {.Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Vertical})
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A number box with up/down buttons. Value (and EditValue) is a Decimal, or DBNull.Value
    ''' while the box is empty or holds no number.
    ''' </summary>
    Public Class SpinEdit
        Inherits TextEdit

        Private ReadOnly m_Spin As New VScrollBar With {.Dock = DockStyle.Right, .Width = 16, .Minimum = 0, .Maximum = 2, .LargeChange = 1, .Value = 1}
        Private m_LastValue As Object = DBNull.Value

        Public Sub New()
            MyBase.New(New RepositoryItemSpinEdit, New TextBox)
            Controls.Add(m_Spin)
            AddHandler m_Spin.Scroll, AddressOf Spin_Scroll
            AddHandler Inner.KeyDown, AddressOf Box_KeyDown
            AddHandler Inner.KeyPress, AddressOf Box_KeyPress
            Text = "0"
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemSpinEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemSpinEdit)
            End Get
        End Property

        Public Event ValueChanged As EventHandler

        ''' <summary>
        ''' Value is an Object that is DBNull while the box holds no number, unlike DevExpress,
        ''' where SpinEdit.Value is a Decimal.
        ''' </summary>
        Public Property Value As Object
            Get
                Dim d As Decimal
                Dim s As String = Text.Trim()
                If Decimal.TryParse(s, NumberStyles.Number, CultureInfo.CurrentCulture, d) OrElse
                   Decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return d
                Return DBNull.Value
            End Get
            Set(ByVal v As Object)
                If v Is Nothing OrElse IsDBNull(v) Then
                    Text = ""
                Else
                    Text = RoundToMask(Convert.ToDecimal(v)).ToString(CultureInfo.CurrentCulture)
                End If
            End Set
        End Property

        Public Overrides Property EditValue As Object
            Get
                Return Value
            End Get
            Set(ByVal v As Object)
                Value = v
            End Set
        End Property

        Private Function RoundToMask(ByVal d As Decimal) As Decimal
            If Properties.Mask.EditMask = "d" Then d = Decimal.Round(d)
            Return d
        End Function

        Private Sub StepBy(ByVal sign As Integer)
            Dim v As Object = Value
            ' Stepping has no lower or upper limit in this stub; DevExpress keeps the value within
            ' Properties.MinValue and MaxValue when those are set.
            Value = If(IsDBNull(v), 0D, CDec(v)) + sign * Properties.Increment
        End Sub

        Private Sub Spin_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
            If e.Type = ScrollEventType.SmallDecrement Then StepBy(1)
            If e.Type = ScrollEventType.SmallIncrement Then StepBy(-1)
            e.NewValue = 1
        End Sub

        Private Sub Box_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Up Then StepBy(1) : e.Handled = True
            If e.KeyCode = Keys.Down Then StepBy(-1) : e.Handled = True
        End Sub

        ''' <summary>Only digits, sign and separators can be typed.</summary>
        Private Sub Box_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "-"c Then Return
            If Properties.Mask.EditMask <> "d" AndAlso (e.KeyChar = "."c OrElse e.KeyChar = ","c OrElse
                CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator.Contains(e.KeyChar)) Then Return
            e.Handled = True
        End Sub

        Protected Overrides Sub OnInnerTextChanged()
            MyBase.OnInnerTextChanged()
            Dim v As Object = Value
            If Not Object.Equals(v, m_LastValue) Then
                m_LastValue = v
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

    ''' <summary>A ComboBox editor over Properties.Items; typing is allowed unless TextEditStyle says otherwise.</summary>
    Public Class ComboBoxEdit
        Inherits TextEdit

        ''' <summary>
        ''' EditValue stays the text of the box here, so a chosen item comes back as a string; in
        ''' DevExpress ComboBoxEdit.EditValue is the item object itself.
        ''' </summary>
        Public Sub New()
            MyBase.New(New RepositoryItemComboBox, New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown})
            AddHandler Properties.Items.Changed, AddressOf Items_Changed
            AddHandler Box.SelectedIndexChanged, Sub(s, e)
                                                     OnInnerTextChanged()
                                                     RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                                                 End Sub
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property

        Private ReadOnly Property Box As ComboBox
            Get
                Return DirectCast(Inner, ComboBox)
            End Get
        End Property

        Public Event SelectedIndexChanged As EventHandler

        Public Property SelectedIndex As Integer
            Get
                Return Box.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                Box.SelectedIndex = value
            End Set
        End Property

        Private Sub Items_Changed(ByVal sender As Object, ByVal e As EventArgs)
            Dim t As String = Box.Text
            Box.BeginUpdate()
            Box.Items.Clear()
            For Each o As Object In Properties.Items
                Box.Items.Add(o)
            Next
            Box.EndUpdate()
            If Box.DropDownStyle = ComboBoxStyle.DropDown Then Box.Text = t
        End Sub

        Protected Overrides Sub OnPropertiesChanged()
            Box.DropDownStyle = If(Properties.TextEditStyle = TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            Box.AutoCompleteMode = If(Properties.AutoComplete AndAlso Box.DropDownStyle = ComboBoxStyle.DropDown, AutoCompleteMode.Append, AutoCompleteMode.None)
            Box.AutoCompleteSource = AutoCompleteSource.ListItems
        End Sub
    End Class

    ''' <summary>
    ''' A drop-down list over Properties.DataSource: shows DisplayMember, EditValue is the ValueMember
    ''' of the chosen row; setting EditValue selects the row with that value.
    ''' </summary>
    Public Class LookUpEdit
        Inherits BaseEdit

        Private ReadOnly m_Values As New List(Of Object)
        Private m_EditValue As Object
        Private m_Filling As Boolean

        Public Sub New()
            MyBase.New(New RepositoryItemLookUpEdit, New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList})
            AddHandler Box.SelectedIndexChanged, AddressOf Box_SelectedIndexChanged
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property

        Private ReadOnly Property Box As ComboBox
            Get
                Return DirectCast(Inner, ComboBox)
            End Get
        End Property

        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return If(Inner Is Nothing, "", Inner.Text)
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Public Overrides Property EditValue As Object
            Get
                Return m_EditValue
            End Get
            Set(ByVal value As Object)
                m_EditValue = value
                SelectByValue()
                ' EditValueChanged is raised on every assignment, even of the value already held;
                ' DevExpress raises it only when the value changes.
                OnEditValueChanged()
            End Set
        End Property

        Private Shared Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            If Object.Equals(a, b) Then Return True
            If a Is Nothing OrElse b Is Nothing Then Return (a Is Nothing OrElse IsDBNull(a)) AndAlso (b Is Nothing OrElse IsDBNull(b))
            Return String.Equals(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture))
        End Function

        Private Sub SelectByValue()
            m_Filling = True
            Box.SelectedIndex = m_Values.FindIndex(Function(v) SameValue(v, m_EditValue))
            m_Filling = False
        End Sub

        Private Shared Function Member(ByVal item As Object, ByVal name As String) As Object
            If String.IsNullOrEmpty(name) Then Return item
            Dim p As PropertyDescriptor = TypeDescriptor.GetProperties(item).Find(name, True)
            Return If(p Is Nothing, item, p.GetValue(item))
        End Function

        ''' <summary>Rebuilds the list from DataSource; a value already chosen stays chosen.</summary>
        Protected Overrides Sub OnPropertiesChanged()
            Dim list As IEnumerable = Nothing
            Dim src As Object = Properties.DataSource
            If TypeOf src Is IListSource Then
                list = DirectCast(src, IListSource).GetList()
            ElseIf TypeOf src Is IEnumerable Then
                list = DirectCast(src, IEnumerable)
            End If
            m_Filling = True
            Box.BeginUpdate()
            Box.Items.Clear()
            m_Values.Clear()
            If list IsNot Nothing Then
                For Each item As Object In list
                    m_Values.Add(Member(item, Properties.ValueMember))
                    Box.Items.Add(Convert.ToString(Member(item, Properties.DisplayMember)))
                Next
            End If
            Box.EndUpdate()
            m_Filling = False
            SelectByValue()
        End Sub

        Private Sub Box_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_Filling OrElse Box.SelectedIndex < 0 Then Return
            m_EditValue = m_Values(Box.SelectedIndex)
            OnEditValueChanged()
            OnTextChanged(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>An on/off switch (a CheckBox showing OnText/OffText); IsOn, Toggled.</summary>
    Public Class ToggleSwitch
        Inherits BaseEdit

        Public Sub New()
            MyBase.New(New RepositoryItemToggleSwitch, New CheckBox With {.Appearance = Appearance.Button, .TextAlign = ContentAlignment.MiddleCenter})
            AddHandler Box.CheckedChanged, Sub(s, e)
                                               ShowState()
                                               RaiseEvent Toggled(Me, EventArgs.Empty)
                                               OnEditValueChanged()
                                           End Sub
            ShowState()
        End Sub

        Public Shadows ReadOnly Property Properties As RepositoryItemToggleSwitch
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemToggleSwitch)
            End Get
        End Property

        Private ReadOnly Property Box As CheckBox
            Get
                Return DirectCast(Inner, CheckBox)
            End Get
        End Property

        Public Event Toggled As EventHandler

        Public Property IsOn As Boolean
            Get
                Return Box.Checked
            End Get
            Set(ByVal value As Boolean)
                Box.Checked = value
            End Set
        End Property

        Public Overrides Property EditValue As Object
            Get
                Return IsOn
            End Get
            Set(ByVal value As Object)
                IsOn = value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso Convert.ToBoolean(value)
            End Set
        End Property

        Private Sub ShowState()
            Box.Text = If(Box.Checked, Properties.OnText, Properties.OffText)
        End Sub

        Protected Overrides Sub OnPropertiesChanged()
            ShowState()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider

    ''' <summary>Marks controls with an error icon and text; ClearErrors removes every mark.</summary>
    Public Class DXErrorProvider
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_Provider As New ErrorProvider With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
        Private ReadOnly m_Errors As New Dictionary(Of Control, String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ContainerControl As ContainerControl
            Get
                Return m_Provider.ContainerControl
            End Get
            Set(ByVal value As ContainerControl)
                m_Provider.ContainerControl = value
            End Set
        End Property

        Public Sub SetError(ByVal control As Control, ByVal errorText As String)
            If String.IsNullOrEmpty(errorText) Then m_Errors.Remove(control) Else m_Errors(control) = errorText
            m_Provider.SetError(control, If(errorText, ""))
        End Sub

        Public Function GetError(ByVal control As Control) As String
            Dim s As String = Nothing
            Return If(m_Errors.TryGetValue(control, s), s, "")
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property HasErrors As Boolean
            Get
                Return m_Errors.Count > 0
            End Get
        End Property

        Public Sub ClearErrors()
            For Each c As Control In m_Errors.Keys.ToList()
                m_Provider.SetError(c, "")
            Next
            m_Errors.Clear()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Provider.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
