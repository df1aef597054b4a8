''' <summary>
''' Wraps a PropertyGrid in a form so callers can set or read the object it displays.
''' </summary>
Public Class frmProperties

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property SelectedObject() As Object
        Get
            Return PropertyGrid1.SelectedObject
        End Get
        Set(Value As Object)
            Me.PropertyGrid1.SelectedObject = Value
        End Set
    End Property

End Class
