' Stand-in for DevExpress.XtraEditors.Controls (DevExpress WinForms): editor buttons, combo box
' items and look-up columns, written from the callers in this repo.
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraEditors.Controls

    ''' <summary>
    ''' Only these eight members exist here; DevExpress's ButtonPredefines has more, such as Plus,
    ''' Minus and Search.
    ''' </summary>
    Public Enum ButtonPredefines
        Glyph
        Combo
        Ellipsis
        SpinUp
        SpinDown
        Close
        OK
        Delete
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum

    Public Class EditorButton
        Public Sub New()
        End Sub

        Public Sub New(ByVal kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public Property Kind As ButtonPredefines
        Public Property Caption As String = ""
        Public Property Visible As Boolean = True
    End Class

    Public Class EditorButtonCollection
        Inherits Collection(Of EditorButton)

        Public Sub AddRange(ByVal buttons As EditorButton())
            For Each b As EditorButton In buttons
                Add(b)
            Next
        End Sub
    End Class

    ''' <summary>The items of a ComboBoxEdit; Changed is raised on every change.</summary>
    Public Class ComboBoxItemCollection
        Inherits DevExpress.XtraBars.ChangeCollection(Of Object)
    End Class

    Public Class LookUpColumnInfo
        Public Sub New()
        End Sub

        Public Sub New(ByVal fieldName As String, ByVal caption As String)
            Me.FieldName = fieldName
            Me.Caption = caption
        End Sub

        Public Property FieldName As String = ""
        Public Property Caption As String = ""
    End Class

    Public Class LookUpColumnInfoCollection
        Inherits Collection(Of LookUpColumnInfo)

        Public Sub AddRange(ByVal columns As LookUpColumnInfo())
            For Each c As LookUpColumnInfo In columns
                Add(c)
            Next
        End Sub
    End Class

End Namespace
