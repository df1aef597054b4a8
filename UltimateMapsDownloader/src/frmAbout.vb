' An About dialog that shows the registration state, displays a description from an RTF file next
' to the executable, and opens links through the shell. Every link handler and the register
' handler send failures to MyAppContext.HandleException rather than letting them escape. Register
' opens the registration dialog with the typed key already filled in; this form closes with OK
' only when that dialog returns OK.
Imports System.IO
Public Class frmAbout
  Inherits DevExpress.XtraEditors.XtraForm

  Private Sub UltraButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub
  Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    Try
      Process.Start("http://www.mapsoftware.example/default.aspx?lng=2&using_product=maps_downloader")
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
    Try
      Process.Start("mailto:support@mapsoftware.example")
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
    Try
      Dim frm As New frmRegisterProduct
      frm.txtLicenseCode.Text = txtRegistrationKey.Text
      ' Only a successful registration ends this form with OK, so the caller can tell a new
      ' registration from a plain close.
      If frm.ShowDialog() = DialogResult.OK Then
        DialogResult = DialogResult.OK
        Me.Close()
      End If
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Registered users can't edit the key group, and its caption then shows the licensed user.
    Me.grpRegister.Enabled = Not MyAppSettings.IsRegisteredProduct
    If MyAppSettings.IsRegisteredProduct Then
      Me.grpRegister.Text = "Single user license is activated. User: " & MyAppSettings.LicensedUserFullName
    End If
    Me.AcceptButton = btnOK
    Me.RichTextBox1.ReadOnly = True
    RichTextBox1.LoadFile(Path.Combine(Application.StartupPath, "AboutUMD.rtf"))
    ' Works on the RTF markup after loading, swapping a fixed version string for the running
    ' application's version.
    RichTextBox1.Rtf = RichTextBox1.Rtf.Replace("3.0.7", MyAppContext.ApplicationVersion)
  End Sub

  Private Sub LinkLabel1_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
    Try
      Process.Start("https://www.regnow.com/softsell/nph-softsell.cgi?item=21805-8")
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
    ' Closing through OK still reports Cancel, like any close that isn't a registration.
    DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub RichTextBox1_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
    Try
      ' Hands any link found in the RTF text straight to the shell.
      Process.Start(e.LinkText)
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

End Class
