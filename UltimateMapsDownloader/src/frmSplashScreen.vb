''' <summary>
''' Shown while the first map window loads
''' </summary>
Public Class frmSplashScreen
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Makes a borderless form, centred and kept out of the taskbar, with one label that fills it:
    ''' two lines in 12-point type of the form's font family.
    ''' </summary>
    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.Size = New Size(360, 120)
        Dim lbl As New Label
        lbl.Dock = DockStyle.Fill
        lbl.TextAlign = ContentAlignment.MiddleCenter
        lbl.Font = New Font(Me.Font.FontFamily, 12)
        lbl.Text = "Ultimate Maps Downloader" & vbCrLf & "Loading..."
        Me.Controls.Add(lbl)
    End Sub

End Class
