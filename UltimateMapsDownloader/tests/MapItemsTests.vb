Imports System.Reflection
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' Map window: markers, routes and Foursquare venues, each job from its ribbon item, menu or
''' gallery to what the map shows. Every test works in a map window of its own and closes it.
''' </summary>
<Collection("Program")>
Public Class MapItemsTests

    ''' <summary>
    ''' Eiffel and Louvre are close enough to fit in one view at zoom 13 or more. Cairo is far from
    ''' both and serves as a place away from every marker and route.
    ''' </summary>
    Private Shared ReadOnly Eiffel As New PointLatLng(48.8584, 2.2945)
    Private Shared ReadOnly Louvre As New PointLatLng(48.8606, 2.3376)
    Private Shared ReadOnly Cairo As New PointLatLng(30.0444196, 31.2357116)

#Region "Markers"

    <Fact>
    Public Sub AddMarkerShowsItsLocationInfoAlsoOnHover()
        ' NewMap also places the current marker at Eiffel, and Add marker adds its marker at the
        ' current marker's place.
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Click(map.RibbonControl1, "Add marker")
            ' Single checks that exactly one UmdMarker was added. The current-location marker is
            ' filtered out by OfType, since after Clear Markers it remains as the only marker.
            Dim m = Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Single())
            ' Name and description come from the marker's position. At this point the name is the
            ' country and the description mentions the tower.
            Assert.Equal("France", m.MarkerName)
            Assert.Contains("Eiffel Tower", m.MarkerDescription)
            Assert.StartsWith("France", Hint(map))
            ' A dy of -16 puts the pointer 16 pixels above the marker's point, over its icon.
            ' Moving on to Cairo then leaves every marker, so the hint must go.
            Mouse(map, m.Position, MouseButtons.None, -16)
            Mouse(map, Cairo)
            Assert.Null(Hint(map))
            ' The pointer's own moves reach the map after ours: they are let through before hovering again
            Ui.Pump()
            Mouse(map, m.Position, MouseButtons.None, -16)
            ' The hint text is the name, a line break, then the description.
            Assert.StartsWith("France" & vbCrLf & m.MarkerDescription, Hint(map))
            ' The hint goes by itself, leaving the map free for the pointer.
            Ui.WaitFor(Function() Hint(map) Is Nothing, 10)
            ' After the marker's menu is dismissed, the location menu copies the clicked place's info
            Mouse(map, m.Position, MouseButtons.Right, -16)
            Ui.Run(Sub() map.popMenuMarker.HidePopup())
            ' Same longitude as the tower but slightly further north, so the click is off the
            ' marker's icon.
            Mouse(map, New PointLatLng(48.8614, 2.2945), MouseButtons.Right)
            MenuClick(map.popmenuLocation, "Copy Location Info to Clipboard")
            ' The expected position is the current marker's, so the clicked place must become the
            ' current marker's position.
            Dim place = Ui.Run(Function() map.UmdProject.CurrentMarker.Position)
            Assert.EndsWith("Position: " & place.ToString, Ui.Run(Function() Clipboard.GetText()))
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub PoiFromGalleryIsEnteredThenEditedKeepingItsUrl()
        Dim map = NewMap(Louvre, 15)
        Try
            ' The entry dialog's answer, a name and a web address followed by OK, is set before
            ' the gallery pick that opens the dialog.
            Ui.Answer(Of frmMarkerDataEntry)(Sub(f)
                                                 f.txtName.Text = "My Museum"
                                                 f.txtURL.Text = "www.museum.example"
                                                 f.btnOk.PerformClick()
                                             End Sub)
            ' The gallery button whose item tag is Places#Museum is clicked, and that tag becomes
            ' the marker's category.
            PickFromGallery(map, "BarButtonItem1", "Places#Museum")
            Dim m = Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Single())
            Assert.Equal("Places#Museum", m.Category)
            Assert.Equal("My Museum", m.MarkerName)
            ' The marker is placed at the current marker's position, which NewMap set to the
            ' Louvre.
            Assert.Equal(Louvre, m.Position)

            Dim shownUrl As String = Nothing
            ' The second answer records the address the edit dialog shows and changes only the
            ' name.
            Ui.Answer(Of frmMarkerDataEntry)(Sub(f)
                                                 shownUrl = f.txtURL.Text
                                                 f.txtName.Text = "Louvre"
                                                 f.btnOk.PerformClick()
                                             End Sub)
            Mouse(map, m.Position, MouseButtons.Right, -16)
            MenuClick(map.popMenuMarker, "Edit Marker")
            Assert.Equal("www.museum.example", shownUrl)
            Assert.Equal("Louvre", m.MarkerName)
            ' The address must survive the edit unchanged, even though only the name was entered.
            Assert.Equal("www.museum.example", m.URL)
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub RemoveMarkerAndClearMarkersKeepTheCurrentLocation()
        Dim map = NewMap(Eiffel, 15)
        Try
            ' The current-location marker is kept to check that it outlives both Remove and Clear.
            Dim cur = map.UmdProject.CurrentMarker
            Ui.Click(map.RibbonControl1, "Add marker")
            ' Moving the current marker before the second Add marker puts the two markers at
            ' different places.
            Ui.Run(Sub() cur.Position = Louvre)
            Ui.Click(map.RibbonControl1, "Add marker")
            ' Yes confirms the question that Remove Marker raises.
            Ui.AnswerMessage(DialogResult.Yes)
            ' The right click just above the Eiffel point opens that marker's menu, so only that
            ' marker is removed.
            Mouse(map, Eiffel, MouseButtons.Right, -16)
            MenuClick(map.popMenuMarker, "Remove Marker")
            Assert.Equal({Louvre}, Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Select(Function(x) x.Position).ToArray()))

            Ui.AnswerMessage(DialogResult.Yes)
            Ui.Click(map.RibbonControl1, "Clear Markers")
            ' After Clear Markers, the overlay holds only the current marker, compared as the same
            ' object.
            Assert.Equal({cur}, Ui.Run(Function() map.UmdProject.Markers.Markers.ToArray()))
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub AlwaysShowMarkerInfoDrawsTheMarkersInfoBox()
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Click(map.RibbonControl1, "Add marker")
            Dim m = Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Single())
            Mouse(map, Eiffel, MouseButtons.Right, -16)
            MenuClick(map.popMenuMarker, "Always Show Marker Info")
            Assert.Equal(MarkerTooltipMode.Always, m.ToolTipMode)
            ' With Always mode, the tooltip must also draw on the map, not only report the mode.
            Assert.True(Ui.Run(Function() DrawsInfoBox(m)))

            ' The same menu entry toggles the mode, so a second click sets it to Never.
            Mouse(map, Eiffel, MouseButtons.Right, -16)
            MenuClick(map.popMenuMarker, "Always Show Marker Info")
            Assert.Equal(MarkerTooltipMode.Never, m.ToolTipMode)
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub ZoomAndCenterMarkersShowsThemAll()
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Click(map.RibbonControl1, "Add marker")
            ' With one marker added, the view moves to Cairo at zoom 3 and a second marker is
            ' added at the Louvre. The command must therefore both zoom in and recentre.
            Ui.Run(Sub()
                       map.UmdProject.CurrentMarker.Position = Louvre
                       map.GMap1.Position = Cairo
                       map.GMap1.Zoom = 3
                   End Sub)
            Ui.Click(map.RibbonControl1, "Add marker")
            Ui.Click(map.RibbonControl1, "ZoomAndCenterMarkers")
            Assert.True(map.GMap1.Zoom >= 13)
            ' The centre's longitude must lie between the two markers' longitudes.
            Assert.InRange(map.GMap1.Position.Lng, Eiffel.Lng, Louvre.Lng)
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub ViewInBrowserNeedsAWebAddress()
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Click(map.RibbonControl1, "Add marker")
            Mouse(map, Eiffel, MouseButtons.Right, -16)
            ' With no web address, the menu's browse item is disabled. The menu is hidden before
            ' the next right click.
            Assert.False(map.btnBrowseLocation.Enabled)
            Ui.Run(Sub() map.popMenuMarker.HidePopup())

            ' An ftp address enables the item but is refused as a web address when the item is
            ' used.
            Ui.Run(Sub() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().Single().URL = "ftp://files.example/map")
            Dim n = Ui.Messages.Count
            Ui.AnswerMessage(DialogResult.OK)
            Mouse(map, Eiffel, MouseButtons.Right, -16)
            Assert.True(map.btnBrowseLocation.Enabled)
            MenuClick(map.popMenuMarker, "View in Browser")
            Assert.Contains("not a valid web address", Ui.MessagesSince(n))
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub MarkerEntryWithoutNameIsMarkedAndNotSaved()
        Dim map = NewMap(Eiffel, 15)
        Try
            Dim nameError As String = Nothing, stayedOpen As Boolean
            Dim n = Ui.Messages.Count
            ' OK answers the save-error message that follows the cancelled entry.
            Ui.AnswerMessage(DialogResult.OK)
            Ui.Answer(Of frmMarkerDataEntry)(Sub(f)
                                                 ' Two spaces count as no name, so a name made only
                                                 ' of whitespace is refused like an empty one.
                                                 f.txtName.Text = "  "
                                                 f.btnOk.PerformClick()
                                                 nameError = f.errProvider.GetError(f.txtName)
                                                 stayedOpen = f.Visible
                                                 f.btnCancel.PerformClick()
                                             End Sub)
            PickFromGallery(map, "BarButtonItem1", "Places#Hotel")
            Assert.Equal("Please enter marker name", nameError)
            Assert.True(stayedOpen)
            Assert.Contains("There were errors while trying to save data", Ui.MessagesSince(n))
            ' No UmdMarker may be saved after the refused entry.
            Assert.Empty(Ui.Run(Function() map.UmdProject.Markers.Markers.OfType(Of UmdMarker)().ToList()))
        Finally
            Close(map)
        End Try
    End Sub

#End Region

#Region "Routes"

    <Fact>
    Public Sub RouteFromRibbonAndLocationMenuShowsLengthAndIsZoomedTo()
        Dim map = NewMap(Eiffel, 13)
        Try
            ' The route starts at the current marker's place, Eiffel. The right click at the
            ' Louvre then adds the end point.
            Ui.Click(map.RibbonControl1, "Set route start")
            Mouse(map, Louvre, MouseButtons.Right)
            MenuClick(map.popmenuLocation, "Add Point to Route")
            Dim route = Ui.Run(Function() map.UmdProject.Routes.Routes.Single())
            Assert.Equal(Eiffel, route.From.Value)
            ' Longitude is compared to 3 decimal places, because Mouse rounds the pointer to whole
            ' pixels, so the end lands near the Louvre rather than exactly on it.
            Assert.Equal(Louvre.Lng, route.To.Value.Lng, 3)

            ' Points(5) is a point along the drawn path, so the hover lands on the route itself
            ' rather than on its ends. The route needs at least six points.
            Mouse(map, route.Points(5))
            ' The length is shown with grouped thousands and at most two decimals. For example,
            ' 3.456 km is shown as 3.46 km.
            Assert.StartsWith("Route length: " & route.Distance.ToString("#,##0.##") & " km", Hint(map))
            ' A second point adds a segment; the start pin stays at the route's start
            Mouse(map, New PointLatLng(48.8698, 2.3075), MouseButtons.Right)
            MenuClick(map.popmenuLocation, "Add Point to Route")
            Assert.Equal(2, Ui.Run(Function() map.UmdProject.Routes.Routes.Count))
            Assert.Equal(Eiffel, Ui.Run(Function() map.UmdProject.Routes.Markers.OfType(Of PinMarker)().Single(Function(m) m.PinType = PinMarker.PinTypeEnum.PinRouteStart).Position))

            ' The current marker and the view are moved to Cairo at zoom 3, so ZoomAndCenterRoutes
            ' must bring the view back to the route.
            Ui.Run(Sub()
                       map.UmdProject.CurrentMarker.Position = Cairo
                       map.GMap1.Position = Cairo
                       map.GMap1.Zoom = 3
                   End Sub)
            Ui.Click(map.RibbonControl1, "ZoomAndCenterRoutes")
            Assert.True(map.GMap1.Zoom >= 13)
            Assert.InRange(map.GMap1.Position.Lng, Eiffel.Lng, Louvre.Lng)
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub RemoveRouteAndClearRoutesLeaveTheCurrentLocation()
        Dim map = NewMap(Eiffel, 13)
        Try
            Dim cur = map.UmdProject.CurrentMarker
            ' The start is set at Eiffel, then the current marker moves to the Louvre. The
            ' ribbon's Add Point to Route then adds the end without a right click.
            Ui.Click(map.RibbonControl1, "Set route start")
            Ui.Run(Sub() cur.Position = Louvre)
            Ui.Click(map.RibbonControl1, "Add Point to Route")
            Dim route = Ui.Run(Function() map.UmdProject.Routes.Routes.Single())
            Ui.AnswerMessage(DialogResult.Yes)
            ' A right click on a point of the route opens the route menu, and Yes answers the
            ' removal question.
            Mouse(map, route.Points(5), MouseButtons.Right)
            MenuClick(map.popMenuRoute, "Remove Route")
            Assert.Empty(map.UmdProject.Routes.Routes)
            ' Removing the only route also removes its pins.
            Assert.Empty(map.UmdProject.Routes.Markers.OfType(Of PinMarker)())

            Ui.Run(Sub() cur.Position = Eiffel)
            Ui.Click(map.RibbonControl1, "Add Point to Route")
            Ui.AnswerMessage(DialogResult.Yes)
            Ui.Click(map.RibbonControl1, "Clear Route")
            Assert.Empty(map.UmdProject.Routes.Routes)
            ' Clear Route empties the route overlay's markers entirely. The current-location
            ' marker must still be in one of the map's overlays.
            Assert.Empty(map.UmdProject.Routes.Markers)
            Assert.True(Ui.Run(Function() map.GMap1.Overlays.Any(Function(o) o.Markers.Contains(cur))))
        Finally
            Close(map)
        End Try
    End Sub

#End Region

#Region "Foursquare"

    <Fact>
    Public Sub CategoriesGalleryHasTheServicesCategoriesWithIcons()
        Dim map = NewMap(Eiffel, 15)
        Try
            Dim items = Ui.Run(Function() map.galFSquare.Gallery.Groups.SelectMany(Function(g) g.Items).ToList())
            Assert.Contains(items, Function(i) i.Caption = "Museum")
            Assert.Contains(items, Function(i) i.Caption = "Food")
            ' Every item across all groups must have an image.
            Assert.All(items, Sub(i) Assert.NotNull(i.Image))
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub NearbyVenuesAllOnceEachThenByCategoryThenCleared()
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Click(map.RibbonControl1, "FSQR_GetNearbyLocations")
            Dim names = Ui.Run(Function() Venues(map))
            Assert.Contains("Eiffel Tower", names)
            Ui.Click(map.RibbonControl1, "FSQR_GetNearbyLocations")
            ' Venues returns sorted names, so a second fetch at the same place must give the same
            ' list with no venue added twice.
            Assert.Equal(names, Ui.Run(Function() Venues(map)))

            ' Yes confirms the question that Clear Foursquare Markers raises.
            Ui.AnswerMessage(DialogResult.Yes)
            Ui.Click(map.RibbonControl1, "Clear Foursquare Markers")
            Assert.Empty(map.UmdProject.FoursquareMarkers.Markers)

            ' The Museum item's tag is the value the gallery button is matched by.
            Dim museum = Ui.Run(Function() map.galFSquare.Gallery.Groups.SelectMany(Function(g) g.Items).First(Function(i) i.Caption = "Museum"))
            PickFromGallery(map, "BarButtonItem18", CStr(museum.Tag))
            ' With the Museum category, only this one venue comes back near the Eiffel point.
            Assert.Equal({"Musée du quai Branly"}, Ui.Run(Function() Venues(map)))
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub NearbyVenuesAlongARouteComeFromItsWholeLength()
        Dim map = NewMap(Eiffel, 13)
        Try
            Ui.Click(map.RibbonControl1, "Set route start")
            ' The current marker goes to the Louvre for the end point and then to Cairo, so the
            ' venues must come from the route and not from the current location.
            Ui.Run(Sub() map.UmdProject.CurrentMarker.Position = Louvre)
            Ui.Click(map.RibbonControl1, "Add Point to Route")
            Dim route = Ui.Run(Function() map.UmdProject.Routes.Routes.Single())
            Ui.Run(Sub() map.UmdProject.CurrentMarker.Position = Cairo)
            Mouse(map, route.Points(5), MouseButtons.Right)
            ' Foursquare > Get Nearby Venues of the route's menu: its gallery opens as the pointer rests
            ' on the item, beside it, so that the item can be clicked
            Dim covered As Boolean
            Ui.Run(Sub()
                       ' The route menu's strip is read from PopupControl's private m_Menu field,
                       ' in the same way as in MenuClick.
                       Dim strip = CType(GetType(PopupControl).GetField("m_Menu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(map.popMenuRoute), ContextMenuStrip)
                       Dim sub4sq = strip.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = "Foursquare")
                       sub4sq.ShowDropDown()
                       Dim item = sub4sq.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = "Get Nearby Venues")
                       item.ShowDropDown()
                       ' The gallery's screen bounds are compared with the item's rectangle
                       ' converted to screen coordinates. Any overlap would put the gallery over
                       ' the item.
                       covered = item.DropDown.Bounds.IntersectsWith(item.Owner.RectangleToScreen(item.Bounds))
                       item.PerformClick()
                   End Sub)
            Assert.False(covered)
            Dim names = Ui.Run(Function() Venues(map))
            ' A venue at each end of the route shows that the search covers its whole length.
            Assert.Contains("Eiffel Tower", names)
            Assert.Contains("Musée du Louvre", names)
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub NearbyTipsShowInTheVenuesHoverInfo()
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Click(map.RibbonControl1, "FSQR_GetNearbyLocations")
            ' Tips are fetched after the venues they belong to.
            Ui.Click(map.RibbonControl1, "FSQR_GetNearbyTips")
            Dim tower = Ui.Run(Function() map.UmdProject.FoursquareMarkers.Markers.OfType(Of FoursquareMarker)().Single(Function(x) x.MarkerName = "Eiffel Tower"))
            ' The tooltip mode stays Never, so the tip can only appear through the hover hint.
            Assert.Equal(MarkerTooltipMode.Never, tower.ToolTipMode)
            Mouse(map, tower.Position)
            Assert.StartsWith("Eiffel Tower", Hint(map))
            Assert.Contains("Book the summit tickets online and skip the queue.", Hint(map))
        Finally
            Close(map)
        End Try
    End Sub

    <Fact>
    Public Sub FoursquareErrorIsShownToTheUser()
        Dim map = NewMap(Eiffel, 15)
        Try
            Ui.Run(Sub()
                       ' Latitude 95 is outside the range -90 to 90. Go! moves the map there, so
                       ' the venue search asks about an invalid place.
                       map.txtLat.EditValue = "95"
                       map.txtLng.EditValue = "2.2945"
                   End Sub)
            Ui.Click(map.RibbonControl1, "Go!")
            Dim n = Ui.Messages.Count
            Ui.AnswerMessage(DialogResult.OK)
            Ui.Click(map.RibbonControl1, "FSQR_GetNearbyLocations")
            Assert.Contains("400 param_error: Invalid geo coordinates", Ui.MessagesSince(n))
            ' No venue marker is added when the service answers with an error.
            Assert.Empty(map.UmdProject.FoursquareMarkers.Markers)
        Finally
            Close(map)
        End Try
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>A new map window (the main window's New Map) at the place and zoom</summary>
    Private Function NewMap(ByVal at As PointLatLng, ByVal zoom As Integer) As frmMap
        ' The children from before the click are kept, so the new window is the single frmMap not
        ' among them. Single throws if the click opened none or more than one.
        Dim before = Ui.Run(Function() MyAppForms.MainForm.MdiChildren.ToList())
        Ui.Click(MyAppForms.MainForm.RibbonControl1, "NewMap")
        Dim map = Ui.Run(Function() MyAppForms.MainForm.MdiChildren.OfType(Of frmMap)().Single(Function(f) Not before.Contains(f)))
        Ui.Run(Sub()
                   map.WindowState = FormWindowState.Maximized
                   ' The current marker is placed at the same point as the view, so ribbon actions
                   ' that use it, such as Add marker and Set route start, act at the given place.
                   map.GMap1.Zoom = zoom
                   map.GMap1.Position = at
                   map.UmdProject.CurrentMarker.Position = at
               End Sub)
        Return map
    End Function

    Private Sub Close(ByVal map As frmMap)
        Ui.Run(Sub() map.Close())
    End Sub

    ''' <summary>The map window's hint (title and text), Nothing when none is up</summary>
    Private Function Hint(ByVal map As frmMap) As String
        ' Nothing when no hint is up, which the tests check to see that a hint has gone.
        Return Ui.Run(Function() map.ToolTipController1.ShownText)
    End Function

    Private Function Venues(ByVal map As frmMap) As String()
        ' The names are sorted, so two lists of the same venues compare equal whatever order the
        ' service returns them in.
        Return map.UmdProject.FoursquareMarkers.Markers.OfType(Of FoursquareMarker)().Select(Function(m) m.MarkerName).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Moves the mouse over the point of the map (dy pixels above it), and clicks there with the
    ''' button unless it is None, through the map control's own mouse handling
    ''' </summary>
    Private Sub Mouse(ByVal map As frmMap, ByVal p As PointLatLng, Optional ByVal button As MouseButtons = MouseButtons.None, Optional ByVal dy As Integer = 0)
        Ui.Run(Sub()
                   ' FromLatLngToLocal gives pixel coordinates on the map control. They are
                   ' rounded to whole pixels and shifted by dy.
                   Dim l = map.GMap1.FromLatLngToLocal(p)
                   ' The real pointer goes there too, so that what it sends agrees.
                   Cursor.Position = map.GMap1.PointToScreen(New Point(CInt(l.X), CInt(l.Y) + dy))
                   ' A click is sent as the sequence move, down, up, click. With no button, only
                   ' the move is sent.
                   Dim steps = If(button = MouseButtons.None, {"OnMouseMove"}, {"OnMouseMove", "OnMouseDown", "OnMouseUp", "OnMouseClick"})
                   For Each s In steps
                       ' The move carries no button, and the other events carry the given button
                       ' with a click count of 1.
                       Dim e As New MouseEventArgs(If(s = "OnMouseMove", MouseButtons.None, button), 1, CInt(l.X), CInt(l.Y) + dy, 0)
                       ' The handlers are protected on Control and called by reflection, so the
                       ' map's own overrides run as they would for real input.
                       GetType(Control).GetMethod(s, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map.GMap1, {e})
                   Next
               End Sub)
    End Sub

    ''' <summary>Clicks the item of the shown popup menu, then closes the menu</summary>
    Private Sub MenuClick(ByVal menu As PopupMenu, ByVal caption As String)
        Ui.Run(Sub()
                   ' The popup's ContextMenuStrip is read from PopupControl's private m_Menu
                   ' field, and the entry is found by its exact text.
                   Dim strip = CType(GetType(PopupControl).GetField("m_Menu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(menu), ContextMenuStrip)
                   strip.Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = caption).PerformClick()
                   ' The menu is hidden after the click, so the next right click opens a fresh
                   ' menu.
                   menu.HidePopup()
               End Sub)
    End Sub

    ''' <summary>Opens the gallery of the ribbon item and clicks the gallery item with the tag</summary>
    Private Sub PickFromGallery(ByVal map As frmMap, ByVal itemName As String, ByVal tag As String)
        Ui.Run(Sub()
                   ' The ribbon item is found by name among the drop-down items of the ribbon's
                   ' tool strips. Its first drop-down entry hosts the gallery panel.
                   Dim v = Ui.AllControls(map.RibbonControl1).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.OfType(Of ToolStripDropDownItem)()).First(Function(i) i.Name = itemName)
                   v.ShowDropDown()
                   Dim panel = DirectCast(v.DropDownItems(0), ToolStripControlHost).Control
                   ' Each button's Tag holds its GalleryItem, whose own Tag is compared with the
                   ' wanted value. Because tag.Equals is called on the string, a Tag of another
                   ' type simply does not match.
                   panel.Controls.OfType(Of Button)().First(Function(b) tag.Equals(DirectCast(b.Tag, GalleryItem).Tag)).PerformClick()
               End Sub)
    End Sub

    ''' <summary>True when the marker's tooltip draws something</summary>
    Private Shared Function DrawsInfoBox(ByVal m As GMapMarker) As Boolean
        ' A new bitmap starts fully transparent, so after drawing, only the tooltip's output has
        ' alpha.
        Using bmp As New Bitmap(m.Overlay.Control.Width, m.Overlay.Control.Height)
            Using g = Graphics.FromImage(bmp)
                m.ToolTip.OnRender(g, m)
            End Using
            ' Every second pixel in both directions is tested, a quarter of them. Any pixel that
            ' is not fully transparent means the tooltip drew something.
            For x = 0 To bmp.Width - 1 Step 2
                For y = 0 To bmp.Height - 1 Step 2
                    If bmp.GetPixel(x, y).A <> 0 Then Return True
                Next
            Next
        End Using
        Return False
    End Function

#End Region

End Class
