''' <summary>
''' Edits the application's map settings in a dialog and pushes them into the GMap.NET library and
''' any open map windows. On load, LoadData fills the drop-downs from enum types and copies the
''' current MyAppSettings values into the controls. On OK, the form checks ValidateData and asks for
''' confirmation, then SaveData writes the controls back to MyAppSettings and calls
''' SetGlobalApplicationOptions. That shared method can also be called on its own to apply stored
''' settings without opening the form. A separate button empties the tile cache after its own
''' confirmation.
''' </summary>
Public Class frmOptions

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Enter and Escape then trigger OK and Cancel without extra key handling.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        LoadData()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If Not ValidateData() Then
                Call Helpers.ShowWarning("Cant save invalid data. Please correct the data and try again.", "Ultimate Maps Downloader")
                Return
            End If
            If Helpers.ShowConfirm("Are you really sure you want to save the changes?", "Ultimate Maps Downloader") Then
                ' SaveData catches its own exceptions, so the dialog still closes with OK even if
                ' a setting could not be written.
                SaveData()
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnClearCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearCache.Click
        Try
            If MessageBox.Show("Are You sure?", "Clear cache?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                MyAppContext.StatusBarText = "Clearing map cache"

                ' The cutoff is one day ahead of now, so every tile cached up to this moment is
                ' older than it and is deleted.
                GMap.NET.Singleton(Of GMap.NET.GMaps).Instance.PrimaryCache.DeleteOlderThan(DateTime.Now.AddDays(1), Nothing)
                MsgBox("All cached tiles are deleted from the cache file.")
            End If
        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub


#Region " DATA methods "
    Public Sub LoadData()
        ' Each drop-down is filled from an enum type before its value is set, so the stored value
        ' has a matching entry to select.
        Helpers.fillDropDownListWithEnums(ddlMapLenguage, GetType(GMap.NET.LanguageType), False)
        ' ToString("D") gives the enum's number as text, such as "3" for a value of 3, which
        ' matches the value SaveData turns back with CInt.
        ddlMapLenguage.EditValue = MyAppSettings.GMapLenguage.ToString("D")

        Helpers.fillDropDownListWithEnums(ddlDefaultMapServer, GetType(Enums.MapTypeFlag), False)
        ddlDefaultMapServer.EditValue = MyAppSettings.DefaultMapServer.ToString("D")

        Helpers.fillDropDownListWithEnums(ddlCacheMode, GetType(GMap.NET.AccessMode), False)
        ddlCacheMode.EditValue = MyAppSettings.LoadMapImagesFrom.ToString("D")

        chkUseGeocoderCache.Checked = MyAppSettings.UseGeocoderCache
        chkUsePlacemarkCache.Checked = MyAppSettings.UsePlacemarkCache
        chkUseRouteCache.Checked = MyAppSettings.UseRouteCache

        chkGrid.Checked = MyAppSettings.ShowGrid
        chkAvoidHighways.Checked = MyAppSettings.RoutesAvoidHighways
        chkWalkingMode.Checked = MyAppSettings.RoutesWalkingMode
        chkUseChinaMaps.Checked = MyAppSettings.UseGoogleChinaMaps
    End Sub

    Private Function ValidateData() As Boolean
        Return True
    End Function

    Private Sub SaveData()
        Try
            ' CInt reads the numeric text chosen in the list, so "3" becomes 3 and is cast back to
            ' the enum type.
            MyAppSettings.GMapLenguage = CType(CInt(ddlMapLenguage.EditValue), GMap.NET.LanguageType)
            MyAppSettings.LoadMapImagesFrom = CType(CInt(ddlCacheMode.EditValue), GMap.NET.AccessMode)
            MyAppSettings.DefaultMapServer = CType(CInt(ddlDefaultMapServer.EditValue), Enums.MapTypeFlag)

            MyAppSettings.UseGeocoderCache = chkUseGeocoderCache.Checked
            MyAppSettings.UsePlacemarkCache = chkUsePlacemarkCache.Checked
            MyAppSettings.UseRouteCache = chkUseRouteCache.Checked
            MyAppSettings.ShowGrid = chkGrid.Checked
            MyAppSettings.RoutesAvoidHighways = chkAvoidHighways.Checked
            MyAppSettings.RoutesWalkingMode = chkWalkingMode.Checked
            MyAppSettings.UseGoogleChinaMaps = chkUseChinaMaps.Checked

            'Set the options
            SetGlobalApplicationOptions()

        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Public Shared Sub SetGlobalApplicationOptions()
        Try
            ' Language is a shared provider property, so it applies to every map at once rather
            ' than to one control.
            GMap.NET.MapProviders.GMapProvider.Language = MyAppSettings.GMapLenguage
            GMap.NET.Singleton(Of GMap.NET.GMaps).Instance.UseRouteCache = MyAppSettings.UseRouteCache
            GMap.NET.Singleton(Of GMap.NET.GMaps).Instance.UseGeocoderCache = MyAppSettings.UseGeocoderCache
            GMap.NET.Singleton(Of GMap.NET.GMaps).Instance.UsePlacemarkCache = MyAppSettings.UsePlacemarkCache
            GMap.NET.Singleton(Of GMap.NET.GMaps).Instance.Mode = MyAppSettings.LoadMapImagesFrom

            'Update all maps windows
            Dim _mapForm As frmMap
            ' Only MDI children of type frmMap are updated. Map windows opened later take the grid
            ' setting from elsewhere.
            For Each frm As Form In MyAppForms.MainForm.MdiChildren
                If TypeOf frm Is frmMap Then
                    _mapForm = DirectCast(frm, frmMap)
                    _mapForm.GMap1.ShowTileGridLines = MyAppSettings.ShowGrid
                End If
            Next
        Catch ex As Exception
            ' Failures here go to the debug handler instead of HandleException, unlike the form's
            ' event handlers.
            MyAppContext.HandleDebugException(ex)
        End Try
    End Sub

#End Region

End Class
