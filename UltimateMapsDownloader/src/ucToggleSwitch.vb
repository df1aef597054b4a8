''' <summary>
''' Wraps a label and a toggle control so that Caption and Checked read and write those inner
''' controls directly, and each Toggled event is re-raised as CheckedChanged.
''' </summary>
Public Class ucToggleSwitch

    <System.ComponentModel.Browsable(True)> _
    Public Property Caption As String
        Set(ByVal value As String)
            Me.LabelControl1.Text = value
        End Set
        Get
            Return Me.LabelControl1.Text
        End Get
    End Property
    Public Property Checked As Boolean
        Set(ByVal value As Boolean)
            Me.ToggleCtrl.IsOn = value
        End Set
        Get
            Return Me.ToggleCtrl.IsOn
        End Get
    End Property

    Private Sub ucToggleSwitch_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.BackColor = Color.Transparent
    End Sub

    Public Event CheckedChanged(sender As Object, e As EventArgs)

    Private Sub ToggleCtrl_Toggled(sender As Object, e As EventArgs) Handles ToggleCtrl.Toggled
        ' Passing Me instead of the original sender means handlers receive this user control, not
        ' the inner toggle.
        RaiseEvent CheckedChanged(Me, e)
    End Sub


End Class
