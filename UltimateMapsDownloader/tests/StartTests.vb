''' <summary>
''' Program start: first run shows About, then the main window with a map window and its map
''' </summary>
<Collection("Program")>
Public Class StartTests

    <Fact>
    Public Sub FirstRunShowsMainWindowWithMap()
        Ui.Start()
        Dim map = Ui.Run(Function() MyAppForms.MainForm.MdiChildren.OfType(Of frmMap)().First())
        Assert.True(Ui.Run(Function() MyAppForms.MainForm.Visible))
        Assert.NotNull(map.GMap1.MapProvider)
        Assert.Equal(MyAppSettings.DefaultMapServer, Helpers.GmapMapProvider2UmdMapType(map.GMap1.MapProvider))
        Assert.False(MyAppSettings.IsRegisteredProduct)
    End Sub

End Class
