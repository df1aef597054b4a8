Imports System.Reflection
Imports DevExpress.XtraBars.Ribbon
Imports GMap.NET

''' <summary>
''' The map window's view jobs, each from its ribbon item as a user runs it: map types, zoom,
''' pan, reload, go to, home, location info, find, download area, GPX, image, clipboard, print
''' and the map project
''' </summary>
<Collection("Program")>
Public Class MapViewTests

    ''' <summary>Opens a new map window from the main window, runs the test on it and closes it</summary>
    Friend Shared Sub WithMap(ByVal test As Action(Of frmMap))
        Ui.Start()
        ' The main window's MDI child count is read before the NewMap click, so the condition on
        ' the next line recognises the new map window only by a larger count, not by any window
        ' already open.
        Dim n = Ui.Run(Function() MyAppForms.MainForm.MdiChildren.Length)
        Ui.Click(MyAppForms.MainForm.RibbonControl1, "NewMap")
        Ui.WaitFor(Function() Ui.Run(Function() MyAppForms.MainForm.MdiChildren.Length) > n)
        Dim map = Ui.Map()
        ' The Finally closes the map window even when an assertion inside the test throws, so a
        ' failed test does not leave its window behind for the later tests in the same "Program"
        ' collection.
        Try
            test(map)
        Finally
            Ui.Run(Sub() map.Close())
        End Try
    End Sub

    ''' <summary>
    ''' Both edit boxes get their values inside one call before Go! is clicked, so the Go! handler
    ''' reads the new latitude and longitude together, as after a user typed them.
    ''' </summary>
    Private Shared Sub GoToPlace(ByVal map As frmMap, ByVal lat As Double, ByVal lng As Double)
        Ui.Run(Sub()
                   map.txtLat.EditValue = lat.ToString()
                   map.txtLng.EditValue = lng.ToString()
               End Sub)
        Ui.Click(map.RibbonControl1, "Go!")
    End Sub

    Private Shared Function Position(ByVal map As frmMap) As PointLatLng
        Return Ui.Run(Function() map.GMap1.Position)
    End Function

    ''' <summary>
    ''' xUnit rounds both values to 4 decimal places before comparing, about 11 m of latitude:
    ''' 41.89021 and 41.89024 both round to 41.8902 and pass, while 41.89026 rounds to 41.8903 and
    ''' fails.
    ''' </summary>
    Private Shared Sub AssertAt(ByVal lat As Double, ByVal lng As Double, ByVal p As PointLatLng)
        Assert.Equal(lat, p.Lat, 4)
        Assert.Equal(lng, p.Lng, 4)
    End Sub

    ''' <summary>A mouse event of the map control, as the user's mouse raises it</summary>
    Friend Shared Sub Mouse(ByVal map As frmMap, ByVal what As String, ByVal button As MouseButtons, ByVal p As Point, Optional ByVal delta As Integer = 0)
        ' Control's mouse handlers are protected, so reflection finds the named method on Control
        ' with NonPublic and Instance flags; MethodInfo.Invoke dispatches virtually, so GMap1's
        ' own override runs. The click count is fixed at 1, and delta only matters for
        ' OnMouseWheel, where 120 is one wheel notch.
        Ui.Run(Sub() GetType(Control).GetMethod(what, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map.GMap1, {New MouseEventArgs(button, 1, p.X, p.Y, delta)}))
    End Sub

    ''' <summary>Share of the map image's pixels that are not the empty map's background (tiles drawn)</summary>
    Private Shared Function TileShare(ByVal map As frmMap) As Double
        Return Ui.Run(Function()
                          Using img As Bitmap = CType(map.GMap1.ToImage(), Bitmap)
                              Dim n = 0, all = 0
                              ' Only every 7th pixel in each direction is sampled: a 700 by 490
                              ' image gives 100 times 70, which is 7000 samples.
                              For x = 0 To img.Width - 1 Step 7
                                  For y = 0 To img.Height - 1 Step 7
                                      all += 1
                                      ' ToArgb compares the numeric colour, so a pixel equal to
                                      ' BackColor in value counts as background even though Color
                                      ' equality would also compare names.
                                      If img.GetPixel(x, y).ToArgb() <> map.GMap1.BackColor.ToArgb() Then n += 1
                                  Next
                              Next
                              ' On a zero-sized image all stays 0 and 0 / 0 is NaN in Double
                              ' division, so both the > 0.9 and < 0.5 checks made by the callers
                              ' are false.
                              Return n / all
                          End Using
                      End Function)
    End Function

    Private Shared Function Errors(ByVal since As Integer) As String
        ' Messages are split on line feeds, and only lines containing lower-case "error" or
        ' "Exception" are kept; an empty result means no such line was logged after index since,
        ' and a capitalised "Error" would not count.
        Return String.Join(vbLf, Ui.MessagesSince(since).Split(ChrW(10)).Where(Function(m) m.Contains("error") OrElse m.Contains("Exception")))
    End Function

    <Fact>
    Public Sub MapTypeGalleryShowsTilesOfEach22Types()
        WithMap(Sub(map)
                    Dim items = Ui.Run(Function() map.galMapTypes.Gallery.Groups.SelectMany(Function(g) g.Items).ToList())
                    ' The items of all gallery groups are flattened first, so 22 counts the map
                    ' types across every group.
                    Assert.Equal(22, items.Count)
                    ' A fixed zoom of 4 is set once before the loop, so every provider loads tiles
                    ' for the same view.
                    Ui.Run(Sub() map.GMap1.Zoom = 4)
                    For Each item In items
                        Dim it = item
                        ' OnItemClick is protected on GalleryDropDown, so it is invoked through
                        ' reflection with the item, as when a user picks it from the gallery.
                        Ui.Run(Sub() GetType(GalleryDropDown).GetMethod("OnItemClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map.galMapTypes, {it}))
                        ' Each gallery item's Tag holds the Integer value of its MapTypeFlag, and
                        ' the check below compares it with the flag mapped back from the active
                        ' provider.
                        Dim t = CType(CInt(it.Tag), Enums.MapTypeFlag)
                        Assert.Equal(t, Ui.Run(Function() Helpers.GmapMapProvider2UmdMapType(map.GMap1.MapProvider)))
                        Assert.Equal(AlreLor.ApplicationBuildingBlocks.EnumDescriptionAttribute.GetEnumDescription(t), Ui.Run(Function() MyAppForms.MainForm.lblMapServer.Caption))
                        Ui.WaitFor(Function() TileShare(map) > 0.9)
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub ZoomInOutListAndWheel()
        WithMap(Sub(map)
                    Dim zoom = Function() Ui.Run(Function() map.GMap1.Zoom)
                    Dim z = zoom()
                    Ui.Click(map.RibbonControl1, "ZoomIn")
                    Assert.Equal(z + 1, zoom())
                    Ui.Click(map.RibbonControl1, "ZoomOut")
                    Assert.Equal(z, zoom())
                    ' PickIndex is passed index 9 and the zoom is expected to become 10, so list
                    ' entry i selects zoom i + 1.
                    Ui.Run(Sub() GetType(DevExpress.XtraBars.BarListItem).GetMethod("PickIndex", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map.lstZoomLevels, {9}))
                    Assert.Equal(10, zoom())
                    ' One wheel notch of +120 from zoom 10 is expected to give 11, and both the
                    ' list caption and the main window's status caption must follow.
                    Mouse(map, "OnMouseWheel", MouseButtons.None, New Point(10, 10), 120)
                    Assert.Equal(11, zoom())
                    Assert.Equal("Zoom 11", Ui.Run(Function() map.lstZoomLevels.Caption))
                    Assert.Equal("Zoom 11", Ui.Run(Function() MyAppForms.MainForm.lblZoomLevel.Caption))
                End Sub)
    End Sub

    <Fact>
    Public Sub DragPansTheMap()
        WithMap(Sub(map)
                    ' Zoom 10 is fixed so that the pixel offsets below stand for a definite
                    ' distance.
                    Ui.Run(Sub() map.GMap1.Zoom = 10)
                    Dim c = Ui.Run(Function() New Point(map.GMap1.Width \ 2, map.GMap1.Height \ 2))
                    ' Dragging the map content 50 px right and 30 px down brings to the center
                    ' what was at (c.X - 50, c.Y - 30), so that point is taken as the expected
                    ' center before any mouse event.
                    Dim target = Ui.Run(Function() map.GMap1.FromLocalToLatLng(c.X - 50, c.Y - 30))
                    Mouse(map, "OnMouseDown", MouseButtons.Left, c)
                    ' The drag is delivered as two half steps between down and up, so the map sees
                    ' movement with the button held.
                    Mouse(map, "OnMouseMove", MouseButtons.Left, New Point(c.X + 25, c.Y + 15))
                    Mouse(map, "OnMouseMove", MouseButtons.Left, New Point(c.X + 50, c.Y + 30))
                    Mouse(map, "OnMouseUp", MouseButtons.Left, New Point(c.X + 50, c.Y + 30))
                    AssertAt(target.Lat, target.Lng, Position(map))
                End Sub)
    End Sub

    <Fact>
    Public Sub ReloadLoadsTilesFromServerAndKeepsCacheMode()
        WithMap(Sub(map)
                    ' GMaps.Instance is shared by every map, so its mode is saved here and
                    ' restored in the Finally to leave later tests unaffected.
                    Dim mode = GMaps.Instance.Mode
                    Try
                        GMaps.Instance.Mode = AccessMode.CacheOnly
                        GoToPlace(map, -33.8567844, 151.2152967)
                        ' Zoom 19 asks for tiles that the cache-only mode cannot supply, which the
                        ' next wait proves.
                        Ui.Run(Sub() map.GMap1.Zoom = 19)
                        ' Offline (cache only) the new tiles are not there
                        Ui.WaitFor(Function() TileShare(map) < 0.5)
                        Ui.Pump(300)
                        Ui.Click(map.RibbonControl1, "Reload")
                        ' Reload must fetch the missing tiles, as the next wait shows, while
                        ' leaving the shared mode at CacheOnly afterwards.
                        Assert.Equal(AccessMode.CacheOnly, GMaps.Instance.Mode)
                        Ui.WaitFor(Function() TileShare(map) > 0.9)
                    Finally
                        GMaps.Instance.Mode = mode
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub GoToLatLngMovesMapAndCurrentMarker()
        WithMap(Sub(map)
                    GoToPlace(map, 41.8902102, 12.4922309)
                    AssertAt(41.8902102, 12.4922309, Position(map))
                    AssertAt(41.8902102, 12.4922309, Ui.Run(Function() map.UmdProject.CurrentMarker.Position))
                End Sub)
    End Sub

    <Fact>
    Public Sub SaveLocationAsHomeThenGoHome()
        ' The three settings are captured before the window opens and restored in the Finally even
        ' if WithMap throws; the array holds them as one numeric type, so the zoom is converted
        ' back with CInt.
        Dim old = {MyAppSettings.HomeLat, MyAppSettings.HomeLng, MyAppSettings.HomeZoom}
        Try
            WithMap(Sub(map)
                        GoToPlace(map, 52.2296756, 21.0122287)
                        Ui.Run(Sub() map.GMap1.Zoom = 9)
                        Ui.AnswerMessage(DialogResult.Yes)
                        Ui.Click(map.RibbonControl1, "Set Current Lcation as Home")
                        ' The map is moved and zoomed away from the saved home, so GoToHome has to
                        ' restore both the position and zoom 9.
                        GoToPlace(map, 40.4167754, -3.7037902)
                        Ui.Run(Sub() map.GMap1.Zoom = 5)
                        Ui.Click(map.RibbonControl1, "GoToHome")
                        AssertAt(52.2296756, 21.0122287, Position(map))
                        Assert.Equal(9, Ui.Run(Function() map.GMap1.Zoom))
                    End Sub)
        Finally
            MyAppSettings.HomeLat = old(0)
            MyAppSettings.HomeLng = old(1)
            MyAppSettings.HomeZoom = CInt(old(2))
        End Try
    End Sub

    <Fact>
    Public Sub LocationInfoShowsAndCopiesTheAddress()
        WithMap(Sub(map)
                    GoToPlace(map, 51.5007292, -0.1246254)
                    Ui.Click(map.RibbonControl1, "Location info")
                    Dim shown = Ui.Run(Function() map.ToolTipController1.ShownText)
                    ' The tooltip text starts with the country, then a CR LF, then the street
                    ' address; the test only checks that start.
                    Assert.StartsWith("United Kingdom" & vbCrLf & "Big Ben, Westminster, London SW1A 0AA", shown)
                    Ui.Click(map.RibbonControl1, "Copy Location Info to Clipboard")
                    ' The clipboard must hold exactly the text shown in the tooltip.
                    Assert.Equal(shown, Ui.Run(Function() Clipboard.GetText()))
                End Sub)
    End Sub

    <Fact>
    Public Sub FindByKeywordsAndItsWarnings()
        WithMap(Sub(map)
                    ' The message count is taken before the searches, so the check at the end sees
                    ' only this test's messages.
                    Dim n = Ui.Messages.Count
                    Ui.Run(Sub() map.txtKeyWord.EditValue = "Brandenburg Gate")
                    Ui.Click(map.RibbonControl1, "Find")
                    AssertAt(52.5162746, 13.3777041, Position(map))
                    AssertAt(52.5162746, 13.3777041, Ui.Run(Function() map.UmdProject.CurrentMarker.Position))
                    ' A whitespace-only keyword and an unknown place each leave the map where the
                    ' first successful search put it.
                    For Each keyword In {"  ", "Atlantis"}
                        Dim k = keyword
                        Ui.Run(Sub() map.txtKeyWord.EditValue = k)
                        Ui.AnswerMessage(DialogResult.OK)
                        Ui.Click(map.RibbonControl1, "Find")
                        AssertAt(52.5162746, 13.3777041, Position(map))
                    Next
                    ' The two warnings must appear in this order, one per failed search, joined by
                    ' a line feed.
                    Assert.Equal("Please enter keywords" & vbLf & "We are sorry, but we can't find location for these keywords!", Ui.MessagesSince(n))
                End Sub)
    End Sub

    <Fact>
    Public Sub SelectCenterAndClearDownloadArea()
        WithMap(Sub(map)
                    GoToPlace(map, 41.9027835, 12.4963655)
                    Ui.Click(map.RibbonControl1, "Set top left corner")
                    GoToPlace(map, 41.8902102, 12.4922309)
                    Ui.Click(map.RibbonControl1, "Set bottom right corner")
                    ' Single requires exactly one polygon after the two corners are set.
                    Dim area = Ui.Run(Function() map.UmdProject.Polygons.Polygons.Single().Points.ToList())
                    ' Point 0 is the south-west corner, with the smaller latitude and longitude,
                    ' and point 2 the north-east one, whatever the click order: here the
                    ' bottom-right click has the smaller longitude, so it supplies point 0.
                    AssertAt(41.8902102, 12.4922309, area(0))
                    AssertAt(41.9027835, 12.4963655, area(2))
                    Ui.Click(map.RibbonControl1, "ZoomAndCenterArea")
                    Dim p = Position(map)
                    ' The center should be the midpoint of the area: (41.9027835 + 41.8902102) / 2
                    ' is 41.8965 and (12.4963655 + 12.4922309) / 2 is 12.4943, checked to 2
                    ' decimals.
                    Assert.Equal(41.8965, p.Lat, 2)
                    Assert.Equal(12.4943, p.Lng, 2)
                    Assert.True(Ui.Run(Function() map.GMap1.Zoom) >= 14)
                    Ui.AnswerMessage(DialogResult.Yes)
                    Ui.Click(map.RibbonControl1, "Clear Selected Area")
                    Assert.Empty(Ui.Run(Function() map.UmdProject.Polygons.Polygons.ToList()))
                    ' Clearing must remove the polygon and also reset the project's download-area
                    ' flag.
                    Assert.False(Ui.Run(Function() map.UmdProject.IsDownloadAreaSelectd))
                End Sub)
    End Sub

    <Fact>
    Public Sub GpxExportThenImportGivesSameMarkersAndRoute()
        ' The GUID in "N" format gives 32 hex digits without hyphens, so every run writes its own
        ' temp file.
        Dim file = Path.Combine(Path.GetTempPath(), "umd-view-" & Guid.NewGuid().ToString("N") & ".gpx")
        ' These are declared outside the lambda so the values captured in the first window are
        ' still there after it closes.
        Dim markers As List(Of Tuple(Of String, PointLatLng)) = Nothing
        Dim route As List(Of PointLatLng) = Nothing
        WithMap(Sub(map)
                    GoToPlace(map, 48.858051708916, 2.29449033737183)
                    Ui.Click(map.RibbonControl1, "Add marker")
                    Ui.Click(map.RibbonControl1, "Set route start")
                    GoToPlace(map, 48.856614, 2.3522219)
                    Ui.Click(map.RibbonControl1, "Add marker")
                    Ui.Click(map.RibbonControl1, "Add Point to Route")
                    markers = Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker).Select(Function(m) Tuple.Create(m.MarkerName, m.Position)).ToList())
                    route = Ui.Run(Function() map.UmdProject.Routes.Routes.Single().Points.ToList())
                    Ui.AnswerFile(file)
                    Ui.Click(map.RibbonControl1, "Export to GPX file")
                End Sub)
        ' Checked after the first window closes, so the import below runs against a known
        ' two-marker list.
        Assert.Equal(2, markers.Count)
        Try
            ' A second, fresh map window is used, so the markers and route can only come from the
            ' imported file.
            WithMap(Sub(map)
                        Dim n = Ui.Messages.Count
                        Ui.AnswerFile(file)
                        Ui.Click(map.RibbonControl1, "Import from GPX file")
                        Assert.Equal("", Errors(n))
                        Dim got = Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker).ToList())
                        ' The names must come back in the same order, because positions are then
                        ' compared index by index.
                        Assert.Equal(markers.Select(Function(m) m.Item1), got.Select(Function(m) m.MarkerName))
                        For i = 0 To markers.Count - 1
                            AssertAt(markers(i).Item2.Lat, markers(i).Item2.Lng, got(i).Position)
                        Next
                        Dim points = Ui.Run(Function() map.UmdProject.Routes.Routes.Single().Points.ToList())
                        Assert.Equal(route.Count, points.Count)
                        For i = 0 To route.Count - 1
                            AssertAt(route(i).Lat, route(i).Lng, points(i))
                        Next
                    End Sub)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub SaveMapImageAndCopyMapToClipboard()
        Dim file = Path.Combine(Path.GetTempPath(), "umd-view-" & Guid.NewGuid().ToString("N") & ".jpg")
        WithMap(Sub(map)
                    Dim size = Ui.Run(Function() map.GMap1.Size)
                    Ui.AnswerFile(file, 2)
                    Ui.AnswerMessage(DialogResult.OK)
                    Ui.Click(map.RibbonControl1, "Save Curren Map Image")
                    ' Image.FromFile keeps the file locked until disposal; the Using releases it
                    ' before the delete at the end.
                    Using img = Image.FromFile(file)
                        Assert.Equal(size, img.Size)
                        ' The saved file must have the map control's pixel size and JPEG format.
                        Assert.Equal(Imaging.ImageFormat.Jpeg, img.RawFormat)
                    End Using
                    ' Mono's X11 clipboard holds no images, so only a failure can be seen here
                    Dim n = Ui.Messages.Count
                    Ui.Click(map.RibbonControl1, "Copy to Clipboard")
                    Assert.Equal("", Errors(n))
                End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub PrintPreviewOfTrialCopyHasWatermark()
        WithMap(Sub(map)
                    ' The watermark check only makes sense for an unregistered copy, so the test
                    ' fails early on a registered one.
                    Assert.False(MyAppSettings.IsRegisteredProduct)
                    ' BeginInvoke only queues the Print click on the main window's thread and
                    ' returns, so a preview window opened by that click cannot hold up the wait
                    ' below.
                    Ui.Run(Sub() MyAppForms.MainForm.BeginInvoke(New MethodInvoker(Sub() Ui.Click(map.RibbonControl1, "Print"))))
                    Dim preview As Form = Nothing
                    Ui.WaitFor(Function()
                                   ' The first visible form whose title ends with "Print Preview"
                                   ' is taken as the preview.
                                   preview = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text.EndsWith("Print Preview") AndAlso f.Visible)
                                   Return preview IsNot Nothing
                               End Function)
                    ' The watermark is red text across the page; the map tiles under it hold no red
                    Dim red = Ui.Run(Function()
                                         Dim page = CType(Ui.AllControls(preview).OfType(Of PictureBox).Single().Image, Bitmap)
                                         Dim n = 0
                                         For x = 0 To page.Width - 1 Step 3
                                             For y = 0 To page.Height - 1 Step 3
                                                 Dim c = page.GetPixel(x, y)
                                                 ' A pixel counts as red only when R exceeds both G
                                                 ' and B by more than 60: (200, 100, 100) counts,
                                                 ' (150, 100, 100) does not.
                                                 If c.R > c.G + 60 AndAlso c.R > c.B + 60 Then n += 1
                                             Next
                                         Next
                                         ' The preview is closed inside the same call, after the
                                         ' page has been read and before the count is returned.
                                         preview.Close()
                                         Return n
                                     End Function)
                    ' More than 500 red samples are required, and the failure message shows the
                    ' count found.
                    Assert.True(red > 500, "watermark pixels: " & red)
                End Sub)
    End Sub

    <Fact>
    Public Sub MapProjectSavedThenOpenedGivesSameMap()
        Dim file = Path.Combine(Path.GetTempPath(), "umd-view-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim description As String = Nothing
        WithMap(Sub(map)
                    GoToPlace(map, 35.6894875, 139.6917064)
                    Ui.Click(map.RibbonControl1, "Add marker")
                    ' The new marker's description is kept so it can be compared after the project
                    ' is reopened.
                    description = Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Single().MarkerDescription)
                    Ui.Click(map.RibbonControl1, "Set top left corner")
                    GoToPlace(map, 35.65, 139.75)
                    Ui.Click(map.RibbonControl1, "Set bottom right corner")
                    Ui.Run(Sub()
                               map.GMap1.MapProvider = GMap.NET.MapProviders.GMapProviders.BingHybridMap
                               map.GMap1.Zoom = 13
                           End Sub)
                    Ui.AnswerFile(file)
                    Ui.Click(map.RibbonControl1, "Save Map Project")
                End Sub)
        Try
            Dim n = Ui.Run(Function() MyAppForms.MainForm.MdiChildren.Length)
            Ui.AnswerFile(file)
            ' The project is opened from the main window's ribbon, so the new MDI child must come
            ' from the saved file.
            Ui.Click(MyAppForms.MainForm.RibbonControl1, "Open Map Project")
            Dim map = Ui.Map()
            Try
                Assert.Equal(n + 1, Ui.Run(Function() MyAppForms.MainForm.MdiChildren.Length))
                ' The reopened center is the last place visited before saving, not the first
                ' marker.
                AssertAt(35.65, 139.75, Position(map))
                Assert.Equal(13, Ui.Run(Function() map.GMap1.Zoom))
                Assert.Equal(Enums.MapTypeFlag.BingHybrid, Ui.Run(Function() Helpers.GmapMapProvider2UmdMapType(map.GMap1.MapProvider)))
                Dim area = Ui.Run(Function() map.UmdProject.Polygons.Polygons.Single().Points.ToList())
                ' As in the download-area test, point 0 takes the south latitude and west
                ' longitude: 35.65 from the bottom-right click and 139.6917064 from the top-left
                ' click.
                AssertAt(35.65, 139.6917064, area(0))
                AssertAt(35.6894875, 139.75, area(2))
                ' Requiring a non-empty description keeps the equality check below from passing
                ' with two empty strings.
                Assert.NotEmpty(description)
                Assert.Equal(description, Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Single().MarkerDescription))
                Dim caption = AlreLor.ApplicationBuildingBlocks.EnumDescriptionAttribute.GetEnumDescription(Enums.MapTypeFlag.BingHybrid)
                ' The map type button, the main window's server label and the window title (the
                ' file name) are read together in one call and compared as one array.
                Assert.Equal({caption, caption, Path.GetFileName(file)}, Ui.Run(Function() {map.btnMapType.Caption, MyAppForms.MainForm.lblMapServer.Caption, map.Text}))
                ' Zooming in keeps the opened map's place
                Ui.Click(map.RibbonControl1, "ZoomIn")
                AssertAt(35.65, 139.75, Position(map))
            Finally
                Ui.Run(Sub() map.Close())
            End Try
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
