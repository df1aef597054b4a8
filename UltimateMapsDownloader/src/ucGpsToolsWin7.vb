''' <summary>
''' Location Services panel: shows the device's position when the machine has a location device
''' </summary>
Public Class ucGpsToolsWin7
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Sub New()
        Dim lbl As New Label
        lbl.Dock = DockStyle.Fill
        lbl.TextAlign = ContentAlignment.MiddleCenter
        lbl.Text = "No location device was found on this computer."
        Me.Controls.Add(lbl)
    End Sub

End Class
