' Lets the user edit a UmdMarker that the caller assigns through Marker before showing the form.
' On load, the marker's name, description, URL, icon and coordinates are copied into the controls.
' OK runs ValidateData and, only if that passes, SaveData writes the edits back into the same
' marker object and the form closes with DialogResult.OK. Cancel closes with DialogResult.Cancel
' and leaves the marker unchanged.
Imports DevExpress.XtraEditors.DXErrorProvider

Imports GMap.NET

Imports AlreLor.ApplicationBuildingBlocksVB.UI.Validation

''' <summary>
''' Form for marker entry
''' </summary>
''' <remarks></remarks>
Public Class frmMarkerDataEntry
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Declarations "
    ''' <summary>
    ''' The marker is edited in place. It must be set before the form loads, because BindData
    ''' dereferences it without a null check.
    ''' </summary>
    Private m_Marker As UmdMarker = Nothing
    Private m_bParentAddMode As Boolean = False
#End Region

#Region " Properties "
    Public Property Marker() As UmdMarker
        Get
            Return m_Marker
        End Get
        Set(value As UmdMarker)
            m_Marker = value
        End Set
    End Property
#End Region

#Region " Form events "
    Private Sub frmPovrsiniEntry_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Maps Enter to OK and Escape to Cancel, so keyboard closes go through the same
        ' validate-and-save path.
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel

        Me.BindData()
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Try
            If Not Me.ValidateData Then
                Helpers.ShowWarning("There were errors while trying to save data", _
                                                "Ultimate Maps Downloader")

                ' Returning here keeps the dialog open with the error icons visible, so the user
                ' can correct the fields.
                Exit Sub
            End If

            Me.SaveData()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' When an exception occurs, Close is skipped and the form stays open.
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Binds data to controls
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BindData()
        Me.txtName.Text             = Me.m_Marker.MarkerName
        Me.txtDescription.Text      = Me.m_Marker.MarkerDescription
        Me.txtURL.Text              = Me.m_Marker.URL
        ' The icon is only displayed; SaveData never writes it back.
        Me.pbxIcon.Image            = Me.m_Marker.IconImage
        Me.nmbLat.Value             = Me.m_Marker.Position.Lat
        Me.nmbLng.Text              = Me.m_Marker.Position.Lng
    End Sub

    ''' <summary>
    ''' Validates data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateData() As Boolean
        ' Each check runs even after an earlier one fails, so all invalid fields are flagged
        ' together.
        Dim retVal As Boolean = True

        ' Clear all previous errors
        Me.errProvider.ClearErrors()

        ' Mandatory
        If IsDBNull(Me.nmbLat.Value) Then
            retVal = False
            Me.errProvider.SetError(Me.nmbLat, "Latitude is required field")
        End If

        ' Mandatory
        If IsDBNull(Me.nmbLng.Value) Then
            retVal = False
            Me.errProvider.SetError(Me.nmbLng, "Longitude is required field")
        End If

        ' Mandatory
        If Me.txtName.Text.Trim = "" Then
            ' Because of Trim, a name of only spaces, such as "   ", becomes "" and fails.
            retVal = False
            Me.errProvider.SetError(Me.txtName, "Please enter marker name")
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Writes data from form to UmdMarker
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveData()
        With Me.m_Marker
            ' Replaces the whole Position with a new point built from both numeric editors.
            .Position                   = New PointLatLng(Convert.ToDouble(Me.nmbLat.Value), Convert.ToDouble(Me.nmbLng.Value))
            ' Text values are stored trimmed, so " Home " is saved as "Home".
            .MarkerName                 = Me.txtName.Text.Trim
            .MarkerDescription          = Me.txtDescription.Text.Trim
            .URL                        = Me.txtURL.Text.Trim
        End With
    End Sub
#End Region
End Class
