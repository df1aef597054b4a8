Imports System.Globalization
Imports System.Threading.Tasks
Imports GMap.NET

''' <summary>
''' Download Selected Area: the area set with the map window's two corner items, the download
''' dialog opened from its ribbon item, filled and started as a user does, its message boxes
''' answered
''' </summary>
<Collection("Program")>
Public Class DownloadTests

    ' At zoom 2 and 3 this area covers tiles x 1..2, y 1..2 and x 3..4, y 3..4
    Private ReadOnly m_TopLeft As New PointLatLng(20, -30)
    ''' <summary>
    ''' The area runs from lng -30 to 30. At zoom 2 a tile spans 90 degrees, which puts -30 in x 1
    ''' (-90..0) and 30 in x 2. At zoom 3 it spans 45, giving x 3 and 4. Latitude ±20 falls the same
    ''' way, since the y 1 / y 2 edge at zoom 2 lies on the equator.
    ''' </summary>
    Private ReadOnly m_BottomRight As New PointLatLng(-20, 30)

    <Fact>
    Public Sub DownloadWritesTilesLargeTilesCombinedImageWorldFilesAndCoordinates()
        Dim dir = NewFolder()
        Dim desc As String = Nothing
        Dim texts = Download(Sub(f)
                                 desc = f.MapDescription
                                 ' Bit n-1 is zoom n, so 2 Or 4 picks zoom 2 and 3. That is 2x2
                                 ' tiles at each zoom, 8 in all.
                                 Fill(f, dir, 2 Or 4)
                                 ' "D" formats the enum as its number, so the dropdown gets "1"
                                 ' rather than the name.
                                 f.ddlImageFormat.EditValue = Enums.ImageTypes.png.ToString("D")
                                 ' Each zoom gets its own folder, and the file name holds the
                                 ' tile's X and Y and its place i, j within the area; the
                                 ' assertions below build the same names.
                                 f.cmbTileName.Text = "{Path}\{Description}\{MapServer}\Zoom_{Zoom}\Tile_{X}x{Y}_{i}x{j}"
                                 f.chkCombineTilesIntoLargeImage.Checked = True
                                 f.chkCombinetilesinlargertiles.Checked = True
                                 f.nmbLargerTileSize.Value = 3
                                 ' With png as the format, the world files come out with the .pgw
                                 ' extension, which is what CheckWorldFile reads.
                                 f.chkCreateEsriJgwFile.Checked = True
                                 f.chkCreateTxtFileWithTileCoordinates.Checked = True
                                 f.btnRun.PerformClick()
                             End Sub, DialogResult.Yes, DialogResult.OK)
        Try
            Assert.Contains("Total number of tiles for download is 8.", texts)
            Assert.Contains("Finish. Total tiles downloaded 8/8.", texts)
            For Each z In {2, 3}
                Dim folder = Path.Combine(dir, desc, "OpenStreetMap", "Zoom_" & z)
                ' x0 is 1 at zoom 2 and 3 at zoom 3; the same start serves for Y because the
                ' area's tiles are square.
                Dim x0 = 1 + (z - 2) * 2
                Dim coordinates = File.ReadAllLines(Path.Combine(folder, String.Format("Coordinates_{0}_OpenStreetMap_Zoom{1}.txt", desc, z)))
                For i = 0 To 1
                    For j = 0 To 1
                        ' i runs along X and j along Y; e.g. at zoom 3, i = 1 and j = 0 name
                        ' Tile_4x3_1x0.png.
                        Dim name = String.Format("Tile_{0}x{1}_{2}x{3}.png", x0 + i, x0 + j, i, j)
                        Using img = Image.FromFile(Path.Combine(folder, name))
                            Assert.Equal(New Size(256, 256), img.Size)
                        End Using
                        ' A single tile covers one tile of 256 pixels.
                        CheckWorldFile(Path.Combine(folder, name), z, x0 + i, x0 + j, 1, 256, coordinates)
                    Next
                Next
                Dim combined = Path.Combine(folder, String.Format("{0}_OpenStreetMap_Zoom{1}.png", desc, z))
                Using img = Image.FromFile(combined)
                    Assert.Equal(New Size(512, 512), img.Size)
                End Using
                ' The combined image's row in the coordinates file isn't looked for, so no
                ' coordinates are passed.
                CheckWorldFile(combined, z, x0, x0, 2, 512)
                ' Larger tiles of 3x3 on 2x2 tiles: the one block is an edge block, its image 3x3 tiles large
                CheckWorldFile(Path.Combine(folder, String.Format("{0}_OpenStreetMap_Zoom{1}_LargeTile_00x00.png", desc, z)), z, x0, x0, 3, 768, coordinates)
                ' Fixing the line count catches rows beyond the ones looked up above.
                Assert.Equal(7, coordinates.Length)
            Next
        Finally
            ' The output folder is removed even when an assertion fails.
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub TileNamePatternPreviewFillsEveryPlaceholder()
        Dim preview As String = Nothing, desc As String = Nothing
        Download(Sub(f)
                     desc = f.MapDescription
                     ' The preview label must already show this pattern right after Text is set,
                     ' with no other action taken.
                     f.cmbTileName.Text = "{Path}\{Description}\{MapServer}_{Zoom}\{X}_{Y}\{i}x{j}\{Lat}_{Lng}"
                     preview = f.lblSampleTileName.Text
                     ' Closing the dialog here lets Download finish with no download and no queued
                     ' answers.
                     f.Close()
                 End Sub)
        ' The expected text holds fixed sample values for Path, server, zoom, X, Y, i and j. Lat
        ' and Lng come from the area's top-left corner, formatted in the current culture.
        Assert.Equal(String.Format("C:\maps\{0}\Bing_10\13232_11221\5x3\{1}_{2}.jpg", desc, m_TopLeft.Lat, m_TopLeft.Lng), preview)
    End Sub

    <Fact>
    Public Sub UnregisteredCopyRefusesZoomAboveTenAndEmptyChoicesStartNothing()
        Dim dir = NewFolder()
        Dim errors As String = Nothing
        Dim texts = Download(Sub(f)
                                 Fill(f, dir, 0)
                                 ' Fill left the zoom flags at 0, so both choices are now empty
                                 ' and the run must only set the two errors.
                                 f.flgServers.Value = 0
                                 f.btnRun.PerformClick()
                                 ' The two error texts are joined with "|" so a single assertion
                                 ' checks both.
                                 errors = f.errorProvider.GetError(f.flgServers) & "|" & f.errorProvider.GetError(f.flgZoomLevels)
                                 ' 1024 is bit 10, which is zoom 11, above the limit of ten.
                                 Fill(f, dir, 2 Or 1024)
                                 f.btnRun.PerformClick()
                             End Sub, DialogResult.OK, DialogResult.OK)
        Assert.Equal("Please select server(s)|Please select zoom level(s)", errors)
        Assert.Contains("You can't select zoom level greater then 10 in trial version", texts)
        ' Neither run gets as far as counting tiles, and nothing is written to dir.
        Assert.DoesNotContain("Total number of tiles", texts)
        Assert.Empty(Directory.GetFileSystemEntries(dir))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub StopCancelsTheDownload()
        Dim dir = NewFolder()
        ' Stop is pressed while the count waits to be confirmed; the confirm is then answered Yes
        Dim texts = Download(Sub(f)
                                 Fill(f, dir, 2 Or 4)
                                 f.btnRun.PerformClick()
                                 ' Once a run has begun, the same button acts as Stop.
                                 f.btnRun.PerformClick()
                             End Sub, DialogResult.Yes, DialogResult.Yes, DialogResult.OK)
        Assert.Contains("Downloading canceled", texts)
        ' 0/8 means the cancel landed before any tile was fetched.
        Assert.Contains("Finish. Total tiles downloaded 0/8.", texts)
        ' All subfolders are searched, so a file written anywhere under dir fails the test.
        Assert.Empty(Directory.GetFiles(dir, "*.*", SearchOption.AllDirectories))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub CacheOnlyFillsTheCacheAndWritesNothing()
        Dim dir = NewFolder()
        ' The shared cache location is kept and pointed at an empty folder, so the checks below
        ' see only this run's tiles; the Finally block puts it back.
        Dim cache = GMaps.Instance.CacheLocation
        GMaps.Instance.CacheLocation = NewFolder()
        Try
            Dim texts = Download(Sub(f)
                                     ' Flag 4 is zoom 3 alone: tiles 3..4 by 3..4, 4 in all.
                                     Fill(f, dir, 4)
                                     f.chkJustCacheTilesForOfflineUse.Checked = True
                                     f.btnRun.PerformClick()
                                 End Sub, DialogResult.Yes, DialogResult.OK)
            ' Reopened, the dialog is still cache-only: the switch can be turned off, the save options are greyed until then
            Dim states As Boolean() = Nothing
            Download(Sub(f)
                         ' The last entry is a placeholder, filled in once the switch has been
                         ' turned off.
                         states = {f.chkJustCacheTilesForOfflineUse.Checked, f.chkJustCacheTilesForOfflineUse.Enabled, f.txtPath.Enabled, False}
                         f.chkJustCacheTilesForOfflineUse.Checked = False
                         states(3) = f.txtPath.Enabled
                         f.Close()
                     End Sub)
            ' Expected: still ticked and still enabled, the path greyed, and the path enabled
            ' again once the switch is unticked.
            Assert.Equal({True, True, False, True}, states)
            Assert.Contains("Finish. Total tiles downloaded 4/4.", texts)
            Assert.Empty(Directory.GetFileSystemEntries(dir))
            ' Cached tiles are keyed by the GMap provider, so the program's flag is turned into
            ' one.
            Dim osm = Helpers.UmdMapType2GmapMapProvider(Enums.MapTypeFlag.OpenStreetMap)
            For Each p In {New GPoint(3, 3), New GPoint(3, 4), New GPoint(4, 3), New GPoint(4, 4)}
                Assert.NotNull(GMaps.Instance.PrimaryCache.GetImageFromCache(osm, p, 3))
            Next
        Finally
            ' The temporary cache folder is deleted before the old location is put back.
            Directory.Delete(GMaps.Instance.CacheLocation, True)
            GMaps.Instance.CacheLocation = cache
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutSelectedAreaTheDialogIsNotOpened()
        Ui.Start()
        Dim map = Ui.Map()
        ' Clearing the area asks for confirmation, so Yes is queued before the click.
        Ui.AnswerMessage(DialogResult.Yes)
        Ui.Click(map.RibbonControl1, "Clear Selected Area")
        ' n marks where this click's messages begin, so MessagesSince(n) holds only them.
        Dim n = Ui.Messages.Count
        Ui.AnswerMessage(DialogResult.OK)
        Ui.Click(map.RibbonControl1, "Download Selected Area")
        Assert.Contains("Please select area to download", Ui.MessagesSince(n))
        Assert.False(Ui.Run(Function() Application.OpenForms.OfType(Of frmDownloadMap)().Any()))
    End Sub

    ''' <summary>
    ''' Selects the area with the corner items, clicks Download Selected Area, lets act fill the
    ''' dialog, answers the message boxes in turn, waits for the download's end (or the dialog
    ''' closed by act), closes the dialog and clears the area; gives the messages shown
    ''' </summary>
    Private Function Download(ByVal act As Action(Of frmDownloadMap), ByVal ParamArray answers As DialogResult()) As String
        Ui.Start()
        Dim map = Ui.Map()
        ' Ui.Start may return while the map window's Load still runs (it pumps messages)
        Ui.WaitFor(Function() map.UmdProject IsNot Nothing)
        ' For each corner, the current marker is moved to the point and then the ribbon item that
        ' sets that corner is clicked.
        For Each corner In {New KeyValuePair(Of PointLatLng, String)(m_TopLeft, "Set top left corner"), New KeyValuePair(Of PointLatLng, String)(m_BottomRight, "Set bottom right corner")}
            Ui.Run(Sub() map.UmdProject.CurrentMarker.Position = corner.Key)
            Ui.Click(map.RibbonControl1, corner.Value)
        Next
        ' Only messages from here on are returned, so earlier clicks don't leak into the result.
        Dim n = Ui.Messages.Count
        Dim dlg As frmDownloadMap = Nothing
        ' The handler keeps the dialog in dlg, so it can be closed below if act leaves it open.
        Ui.Answer(Of frmDownloadMap)(Sub(f)
                                         dlg = f
                                         act(f)
                                     End Sub)
        ' The answers are queued before the click, in the order the message boxes appear.
        For Each a In answers
            Ui.AnswerMessage(a)
        Next
        ' The click runs on a pool task, since it may not return while the dialog it opens is
        ' still showing; this thread keeps polling in the meantime.
        Dim clicked = Task.Run(Sub() Ui.Click(map.RibbonControl1, "Download Selected Area"))
        ' Waiting stops when the click has returned, because act closed the dialog, or when a
        ' message containing "Finish." has appeared.
        Ui.WaitFor(Function() clicked.IsCompleted OrElse Ui.MessagesSince(n).Contains("Finish."))
        ' Then it waits until no message box is left, so every queued answer has been used.
        Ui.WaitFor(Function() Not Ui.Run(Function() Application.OpenForms.Cast(Of Form)().Any(AddressOf Ui.IsMessageBox)))
        ' A dialog still open after the finish is closed, which lets the click task end before
        ' Wait.
        If Not clicked.IsCompleted Then Ui.Run(Sub() dlg.Close())
        clicked.Wait()
        ' Yes confirms Clear Selected Area, so the next test starts with no area.
        Ui.AnswerMessage(DialogResult.Yes)
        Ui.Click(map.RibbonControl1, "Clear Selected Area")
        Return Ui.MessagesSince(n)
    End Function

    ''' <summary>
    ''' Cache-only is unticked because the dialog reopens with its last state, as the cache test
    ''' shows.
    ''' </summary>
    Private Shared Sub Fill(ByVal f As frmDownloadMap, ByVal dir As String, ByVal zoomFlags As Integer)
        f.txtPath.Text = dir
        f.flgServers.Value = Enums.MapTypeFlag.OpenStreetMap
        f.flgZoomLevels.Value = zoomFlags
        f.chkJustCacheTilesForOfflineUse.Checked = False
    End Sub

    Private Shared Function NewFolder() As String
        ' Each call gives a new GUID-named folder under the temp path and returns its full path.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "umd-download-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>
    ''' The world file beside an image of size x size pixels whose top left tile is (x, y) at zoom
    ''' z and which spans tiles x tiles per side, against the Web Mercator tile edges; and its row
    ''' of the coordinates file when given
    ''' </summary>
    Private Shared Sub CheckWorldFile(ByVal image As String, ByVal z As Integer, ByVal x As Integer, ByVal y As Integer, ByVal tiles As Integer, ByVal size As Integer, Optional ByVal coordinates As String() = Nothing)
        ' The longitude of tile edge tx; e.g. z = 2 and tx = 1 give 1/4 × 360 - 180 = -90.
        Dim lng = Function(tx As Integer) tx / 2 ^ z * 360 - 180
        ' This is the inverse Web Mercator of tile edge ty. ty = 2^(z-1) gives 0; e.g. z = 2 and
        ' ty = 1 give atan(sinh(π/2)) ≈ 66.51.
        Dim lat = Function(ty As Integer) Math.Atan(Math.Sinh(Math.PI * (1 - 2 * ty / 2 ^ z))) * 180 / Math.PI
        ' One pixel's size in degrees. cellY is negative because latitude falls as y grows; e.g. z
        ' = 2, x = 1, one tile and 256 pixels give cellX = 90 / 256 ≈ 0.3516.
        Dim cellX = (lng(x + tiles) - lng(x)) / size, cellY = (lat(y + tiles) - lat(y)) / size
        ' The world file has the image's name with .pgw, one number a line, parsed in the
        ' invariant culture.
        Dim lines = File.ReadAllLines(Path.ChangeExtension(image, ".pgw")).Select(Function(l) Double.Parse(l, CultureInfo.InvariantCulture)).ToArray()
        ' The world file order is: pixel width, two rotation terms of 0, pixel height, then the
        ' centre of the top-left pixel, which is why half a cell is added to the tile's corner.
        Dim expected = {cellX, 0, 0, cellY, lng(x) + cellX / 2, lat(y) + cellY / 2}
        For k = 0 To 5
            ' Compared to 9 decimal places.
            Assert.Equal(expected(k), lines(k), 9)
        Next
        If coordinates Is Nothing Then Return
        ' The row starts with the file name and a tab, and Single fails unless there is exactly
        ' one such row.
        Dim row = coordinates.Single(Function(l) l.StartsWith(Path.GetFileName(image) & vbTab)).Split(vbTab)
        ' The fields after the name are expected as top latitude, left longitude, bottom latitude
        ' and right longitude, compared to 6 places and parsed in the current culture.
        Dim corners = {lat(y), lng(x), lat(y + tiles), lng(x + tiles)}
        For k = 0 To 3
            Assert.Equal(corners(k), Double.Parse(row(k + 1)), 6)
        Next
    End Sub

End Class
