Imports GMap.NET

''' <summary>
''' The Options dialog (Settings in the application menu): saving, applying and keeping the
''' settings, Cancel, and clearing the tile cache
''' </summary>
<Collection("Program")>
Public Class OptionsTests

    ''' <summary>Shows Settings and answers the dialog with act</summary>
    Private Shared Sub Settings(ByVal act As Action(Of frmOptions))
        ' Queued first: Ui.Click waits through Invoke for the click, which the modal dialog holds
        ' until act closes it.
        Ui.Answer(Of frmOptions)(act)
        Ui.Click(MyAppForms.MainForm.RibbonControl1, "Settings")
    End Sub

    <Fact>
    Public Sub OkSavesAppliesAndDialogShowsThemAgain()
        ' Ui.Map starts the program on first use and returns the last map window among the main
        ' window's MDI children.
        Dim map = Ui.Map()
        ' savedEarly starts True, so the check that nothing was saved only passes if it was really
        ' read as False inside the dialog.
        Dim stillOpen = False, savedEarly = True, shown As Object() = Nothing
        ' The watcher hands each window the first queued answer that fits it, so the first message
        ' box shown gets No and the next one Yes.
        Ui.AnswerMessage(DialogResult.No)
        Ui.AnswerMessage(DialogResult.Yes)
        Settings(Sub(f)
                     ' The drop-downs take the enum's number as text, e.g. LanguageType.German as
                     ' CInt(...).ToString(); the check on shown expects the same strings back.
                     f.ddlMapLenguage.EditValue = CInt(LanguageType.German).ToString()
                     f.ddlCacheMode.EditValue = CInt(AccessMode.ServerOnly).ToString()
                     f.ddlDefaultMapServer.EditValue = CInt(Enums.MapTypeFlag.OpenStreetMap).ToString()
                     f.chkGrid.Checked = True
                     f.chkUseRouteCache.Checked = False
                     f.chkWalkingMode.Checked = True
                     ' not sure: the dialog stays, nothing saved
                     f.btnOK.PerformClick()
                     stillOpen = f.Visible
                     savedEarly = MyAppSettings.ShowGrid
                     f.btnOK.PerformClick()
                 End Sub)
        ' Settings are put back in Finally because all test classes share one running program.
        Try
            Assert.True(stillOpen)
            Assert.False(savedEarly)
            Assert.Equal(LanguageType.German, MyAppSettings.GMapLenguage)
            Assert.Equal(AccessMode.ServerOnly, MyAppSettings.LoadMapImagesFrom)
            Assert.Equal(Enums.MapTypeFlag.OpenStreetMap, MyAppSettings.DefaultMapServer)
            Assert.True(MyAppSettings.ShowGrid AndAlso MyAppSettings.RoutesWalkingMode AndAlso Not MyAppSettings.UseRouteCache)
            ' applied to the maps
            Assert.Equal(LanguageType.German, MapProviders.GMapProvider.Language)
            Assert.Equal(AccessMode.ServerOnly, GMaps.Instance.Mode)
            Assert.False(GMaps.Instance.UseRouteCache)
            Assert.True(map.GMap1.ShowTileGridLines)
            ' shown again as saved; Cancel keeps them
            Settings(Sub(f)
                         shown = {f.ddlMapLenguage.EditValue, f.ddlCacheMode.EditValue, f.ddlDefaultMapServer.EditValue, f.chkGrid.Checked, f.chkUseRouteCache.Checked, f.chkWalkingMode.Checked}
                         f.chkGrid.Checked = False
                         f.btnCancel.PerformClick()
                     End Sub)
            Assert.Equal(New Object() {CInt(LanguageType.German).ToString(), CInt(AccessMode.ServerOnly).ToString(), CInt(Enums.MapTypeFlag.OpenStreetMap).ToString(), True, False, True}, shown)
            Assert.True(MyAppSettings.ShowGrid)
        Finally
            Ui.Run(Sub()
                       MyAppSettings.GMapLenguage = LanguageType.English
                       MyAppSettings.LoadMapImagesFrom = AccessMode.ServerAndCache
                       MyAppSettings.DefaultMapServer = Enums.MapTypeFlag.BingSatellite
                       MyAppSettings.ShowGrid = False
                       MyAppSettings.UseRouteCache = True
                       MyAppSettings.RoutesWalkingMode = False
                       frmOptions.SetGlobalApplicationOptions()
                   End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ClearCacheDeletesCachedTilesOnlyWhenConfirmed()
        Dim map = Ui.Map()
        ' Reloading fills the tile cache on disk; tiles counts the .png files under the cache's
        ' TileCache folder and all its subfolders, anew on each call.
        Ui.Run(Sub() map.GMap1.ReloadMap())
        Dim tiles = Function() Directory.GetFiles(Path.Combine(GMaps.Instance.PrimaryCache.Folder, "TileCache"), "*.png", SearchOption.AllDirectories).Length
        Ui.WaitFor(Function() tiles() > 0)
        Dim afterCancel = 0
        ' One answer per message box, in order: the first Clear cache is cancelled at its
        ' question, the second is confirmed with OK and the message after it also closed with OK.
        Ui.AnswerMessage(DialogResult.Cancel)
        Ui.AnswerMessage(DialogResult.OK)
        Ui.AnswerMessage(DialogResult.OK)
        Settings(Sub(f)
                     f.btnClearCache.PerformClick()
                     afterCancel = tiles()
                     f.btnClearCache.PerformClick()
                     ' The count is checked only after Cancel, so the tiles deleted by the second
                     ' press stay deleted when the dialog is cancelled.
                     f.btnCancel.PerformClick()
                 End Sub)
        Assert.True(afterCancel > 0)
        Assert.Equal(0, tiles())
    End Sub

End Class
