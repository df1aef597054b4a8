Imports AlreLor.ApplicationBuildingBlocks

''' <summary>
''' Lists the flags of an enum to tick; Value holds the ticked bits
''' </summary>
Public Class ucFlagsDx
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Items and m_Values share indices, so item i shows the description of the enum value stored
    ''' in m_Values(i).
    ''' </summary>
    Private WithEvents lstFlags As New CheckedListBox
    Private m_FlagsEnum As Type = Nothing
    Private m_Values As New List(Of Integer)

    Public Sub New()
        lstFlags.Dock = DockStyle.Fill
        lstFlags.CheckOnClick = True
        Me.Controls.Add(lstFlags)
    End Sub

    ''' <summary>
    ''' Set by the designer; the flags are listed by their descriptions
    ''' </summary>
    Public Property Localize As Boolean = False

    Public Property FlagsEnum As Type
        Get
            Return m_FlagsEnum
        End Get
        Set(value As Type)
            ' Value is read before the list is cleared and then set again, so bits ticked before
            ' stay ticked wherever the new enum has the same values.
            Dim oldValue = Me.Value
            m_FlagsEnum = value
            lstFlags.Items.Clear()
            m_Values.Clear()
            For Each v As [Enum] In [Enum].GetValues(value)
                m_Values.Add(Convert.ToInt32(v))
                lstFlags.Items.Add(EnumDescriptionAttribute.GetEnumDescription(v))
            Next
            Me.Value = oldValue
        End Set
    End Property

    Public Property Value As Integer
        Get
            Dim result As Integer = 0
            For Each i As Integer In lstFlags.CheckedIndices
                ' ORs together the values of the ticked items; ticking 2 and 4 gives 6. With no
                ' enum set the list is empty, so the result is 0.
                result = result Or m_Values(i)
            Next
            Return result
        End Get
        Set(value As Integer)
            For i = 0 To m_Values.Count - 1
                ' An item is ticked when any of its bits is in value; e.g. 6 ticks the items worth
                ' 2 and 4. A member worth 0 is never ticked.
                lstFlags.SetItemChecked(i, (value And m_Values(i)) <> 0)
            Next
        End Set
    End Property

End Class
