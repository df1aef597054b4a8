' Stand-in for DevExpress.XtraEditors.Repository (DevExpress WinForms): the settings objects of the
' editors (an editor's Properties, or an item a ribbon's BarEditItem shows), written from the callers
' in this repo on plain Windows Forms.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Base of every repository item: a component holding an editor's settings.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        ''' <summary>
        ''' Unlike DevExpress, where changing most settings of a repository item raises
        ''' PropertiesChanged so that shown editors update, plain auto-properties such as this one
        ''' raise nothing in this stub. A shown editor learns of a change only through a setter that
        ''' calls OnPropertiesChanged, or through EndInit.
        ''' </summary>
        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public Property AllowNullInput As DefaultBoolean = DefaultBoolean.Default
        Public ReadOnly Property Appearance As New AppearanceObject

        ''' <summary>Raised when a setting that a shown editor follows changes.</summary>
        Public Event PropertiesChanged As EventHandler

        Protected Sub OnPropertiesChanged()
            RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' A new plain WinForms control showing this item (for a BarEditItem on a ribbon or status bar);
        ''' the value it edits is its Text. The control follows later changes of the item.
        ''' </summary>
        Public Overridable Function CreateEditor() As Control
            Return New TextBox
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            OnPropertiesChanged()
        End Sub
    End Class

    Public Class MaskProperties
        Public Property EditMask As String = ""
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public ReadOnly Property Mask As New MaskProperties
        Public Property NullText As String = ""
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Private m_Style As TextEditStyles = TextEditStyles.Standard

        Public ReadOnly Property Buttons As New EditorButtonCollection

        Public Property TextEditStyle As TextEditStyles
            Get
                Return m_Style
            End Get
            Set(ByVal value As TextEditStyles)
                m_Style = value
                OnPropertiesChanged()
            End Set
        End Property
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit
        Public Property Increment As Decimal = 1D
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemButtonEdit
        Public ReadOnly Property Items As New ComboBoxItemCollection
        Public Property AutoComplete As Boolean = True
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemButtonEdit

        Private m_DataSource As Object
        Private m_DisplayMember As String = ""
        Private m_ValueMember As String = ""

        Public ReadOnly Property Columns As New LookUpColumnInfoCollection
        Public Property PopupSizeable As Boolean = True
        Public Property ShowFooter As Boolean = True
        Public Property ShowHeader As Boolean = True
        Public Property ShowLines As Boolean = True

        Public Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Object)
                m_DataSource = value
                OnPropertiesChanged()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return m_DisplayMember
            End Get
            Set(ByVal value As String)
                m_DisplayMember = value
                OnPropertiesChanged()
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return m_ValueMember
            End Get
            Set(ByVal value As String)
                m_ValueMember = value
                OnPropertiesChanged()
            End Set
        End Property
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
    End Class

    Public Class RepositoryItemToggleSwitch
        Inherits RepositoryItem
        Public Property GlyphAlignment As HorzAlignment = HorzAlignment.Default
        Public Property OnText As String = "On"
        Public Property OffText As String = "Off"
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Public Property Minimum As Integer = 0
        Public Property Maximum As Integer = 100
        Public Property ShowTitle As Boolean
    End Class

    ''' <summary>An endless "working" bar; Stopped halts it (and empties it).</summary>
    Public Class RepositoryItemMarqueeProgressBar
        Inherits RepositoryItem

        Private m_Stopped As Boolean

        Public Property Stopped As Boolean
            Get
                Return m_Stopped
            End Get
            Set(ByVal value As Boolean)
                If m_Stopped = value Then Return
                m_Stopped = value
                OnPropertiesChanged()
            End Set
        End Property

        ''' <summary>A bar whose block slides while not Stopped.</summary>
        Public Overrides Function CreateEditor() As Control
            Dim bar As New MarqueeBar With {.Running = Not Stopped}
            Dim handler As EventHandler = Sub(s, e)
                                              If bar.IsDisposed Then Return
                                              Dim apply As Action = Sub() bar.Running = Not Stopped
                                              If bar.InvokeRequired Then bar.BeginInvoke(apply) Else apply()
                                          End Sub
            AddHandler PropertiesChanged, handler
            AddHandler bar.Disposed, Sub(s, e) RemoveHandler PropertiesChanged, handler
            Return bar
        End Function
    End Class

End Namespace
