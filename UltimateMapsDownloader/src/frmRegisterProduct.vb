''' <summary>
''' Collects a license code, a name and an order ID, and registers the product when OK is clicked.
''' ValidateData first requires all three fields to be non-blank. Two specific legacy codes are
''' refused and the user is offered a purchase page instead. For any other code, a progress panel
''' stays up through an 8-second pause, and then MyAppSettings.RegisterApplication decides. Success
''' stores the name and closes the form with OK, while failure marks the code field.
''' </summary>
Public Class frmRegisterProduct


    ''' <summary>
    ''' The panel is shown only during the pause in btnOK_Click.
    ''' </summary>
    Private Sub frmRegisterProduct_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.ProgressPanel1.Visible = False
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Try
            ' ValidateData has already marked each empty field, so returning here leaves those
            ' marks visible.
            If Not ValidateData() Then Return

            'These are licenses previous to v3.0 - i am forcing user to buy a new license
            If txtLicenseCode.Text.Trim = "2807978" OrElse txtLicenseCode.Text.Trim = "9780728" Then
                If Helpers.ShowConfirm("Your code is for previous version of Ultimate Maps Downloader. You have to buy a new license for UMD v3.x. " _
                               & "Also we are glad to inform you that we offer a big discount for upgrades to the latest version. Use this " _
                               & "coupon code LIZA-CLQO-DBAK when placing an order." & vbNewLine & vbNewLine & _
                               "We are very sorry for any inconveniences. DO YOU WANT TO ORDER THE PRODUCT NOW?", "Product registration") = True Then

                    System.Diagnostics.Process.Start("https://www.regnow.com/softsell/nph-softsell.cgi?item=21805-8")
                End If
                ' Both legacy codes stop here whatever the confirm answer, so they never reach
                ' RegisterApplication.
                Return
            End If

            ' The name is stored untrimmed, while the code is trimmed before registering.
            Dim licensedPerson As String = txtName.Text
            If licensedPerson = "" Then Return

            ProgressPanel1.Visible = True
            Application.DoEvents()  'I am doing this to force control refresh 
            Threading.Thread.Sleep(8000) 'to emulate some long running code :)
            ProgressPanel1.Visible = False

            If MyAppSettings.RegisterApplication(txtLicenseCode.Text.Trim) = True Then
                MyAppSettings.LicensedUserFullName = licensedPerson
                Helpers.ShowInfo("Paid license was activated successfully. Thank you for using and buying Ultimate Maps Downloader.", "Ultimate Maps Downloader")
                ' This tells the ShowDialog caller that registration succeeded, and Cancel reports
                ' the opposite.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                errorProvider.SetError(txtLicenseCode, "Please enter value")
                Helpers.ShowError("Error. Please enter valid license code.", "An error has occurred (Ultimate Maps Downloader)")
            End If
        Catch ex As Exception
            ' Exceptions go to the application handler, and the form stays open.
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function ValidateData() As Boolean
        ' Marks from an earlier attempt, including the one set after a failed registration, are
        ' cleared first.
        errorProvider.ClearErrors()
        ' Every check runs without returning early, so all empty fields get marked together.
        Dim result As Boolean = True

        'Step 1. Checks
        If txtLicenseCode.Text.Trim = "" Then
            errorProvider.SetError(txtLicenseCode, "Please enter value")
            result = False
        End If
        If txtName.Text.Trim = "" Then
            errorProvider.SetError(txtName, "Please enter value")
            result = False
        End If
        If txtOrderId.Text.Trim = "" Then
            errorProvider.SetError(txtOrderId, "Please enter value")
            result = False
        End If

        Return result
    End Function

End Class
