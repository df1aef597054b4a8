' Ties one GMap.NET map control to a project model. Reset sets up the control, creates the
' polygon, marker, Foursquare and route overlays and adds a position marker; every other member
' reads or fills those overlays, so Reset has to run first. SaveProject and LoadProject write and
' read an XML project holding the view position, the download rectangle, plain markers and route
' endpoints, and loading asks the Google routing provider for each route again. Routes are built
' point by point, Foursquare venues and tips become markers, reverse geocoding feeds tooltips and
' marker names, and GPX files are imported into and exported from the same overlays.
Imports System.IO
Imports System.Net


Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports GMap.NET.Projections

Public Class UmdProject

    ''' <summary>
    ''' Map control passed to the constructor; all overlay, zoom, position and provider changes go
    ''' through it, and the class never creates one itself.
    ''' </summary>
    Private GMap1 As GMap.NET.WindowsForms.GMapControl = Nothing

    'Markers
    Private m_TopLeftMarker As GMap.NET.WindowsForms.GMapMarker = Nothing
    ''' <summary>
    ''' Corner pins of the download rectangle. The two properties create them on first read, while
    ''' IsDownloadAreaSelectd reads these fields directly so that it never creates them.
    ''' </summary>
    Private m_BottomRightMarker As GMap.NET.WindowsForms.GMapMarker = Nothing
    ''' <summary>
    ''' These overlays stay Nothing until Reset creates them and adds them to the control; later
    ''' Resets only clear their contents.
    ''' </summary>
    Private m_overlayMarkers As GMap.NET.WindowsForms.GMapOverlay = Nothing
    Private m_overlayForsquareMarkers As GMap.NET.WindowsForms.GMapOverlay = Nothing
    Private m_overlayRoutes As GMap.NET.WindowsForms.GMapOverlay = Nothing
    Private m_overlayPolygons As GMap.NET.WindowsForms.GMapOverlay = Nothing
    ''' <summary>
    ''' Image marker at the map position, created anew by each Reset; SaveProject and ExportGPX
    ''' leave it out because it is not a user marker.
    ''' </summary>
    Private m_CurrentMarker As GMap.NET.WindowsForms.GMapMarker = Nothing
    ''' <summary>
    ''' Start pin of the route being built and the pin at its latest segment end; AddPointToRoute
    ''' extends the chain from the end pin, or from the start when no end exists yet.
    ''' </summary>
    Private m_RouteStart As GMap.NET.WindowsForms.GMapMarker = Nothing
    Private m_RouteEnd As GMap.NET.WindowsForms.GMapMarker = Nothing

    ''' <summary>
    ''' Only stores the control; the overlays and the current marker exist after Reset.
    ''' </summary>
    Public Sub New(ByVal GMapControl As GMap.NET.WindowsForms.GMapControl)
        GMap1 = GMapControl
    End Sub

    ''' <summary>
    ''' Returns Nothing until Reset has run.
    ''' </summary>
    Public ReadOnly Property Markers As GMap.NET.WindowsForms.GMapOverlay
        Get
            Return m_overlayMarkers
        End Get
    End Property

    Public ReadOnly Property FoursquareMarkers As GMap.NET.WindowsForms.GMapOverlay
        Get
            Return m_overlayForsquareMarkers
        End Get
    End Property

    Public ReadOnly Property Routes As GMap.NET.WindowsForms.GMapOverlay
        Get
            Return m_overlayRoutes
        End Get
    End Property

    Public ReadOnly Property Polygons As GMap.NET.WindowsForms.GMapOverlay
        Get
            Return m_overlayPolygons
        End Get
    End Property


    ''' <summary>
    ''' Restores fixed control settings and the user settings, empties every overlay, and puts a new
    ''' current marker at the present map position with zoom 3. Overlays are created and added only
    ''' when missing, so repeated calls reuse the same overlay objects instead of stacking new ones
    ''' on the control.
    ''' </summary>
    Public Sub Reset()

        GMap1.CanDragMap = True
        GMap1.MarkersEnabled = True
        GMap1.RoutesEnabled = True
        GMap1.CacheLocation = MyAppSettings.CacheLocation
        GMap1.MapProvider = UmdMapType2GmapMapProvider(MyAppSettings.DefaultMapServer)
        GMap1.DragButton = MouseButtons.Left
        GMap1.MinZoom = 1
        GMap1.MaxZoom = 20
        GMap1.DisableAltForSelection = False
        GMap1.ShowTileGridLines = False
        GMap1.ShowCenter = False
        GMap1.MapScaleInfoEnabled = True
        ' This later assignment wins over the False set above, so grid lines follow the user
        ' setting.
        GMap1.ShowTileGridLines = MyAppSettings.ShowGrid
        GMap1.NegativeMode = False


        If m_overlayPolygons Is Nothing Then
            m_overlayPolygons = New GMap.NET.WindowsForms.GMapOverlay("Polygons")
            GMap1.Overlays.Add(m_overlayPolygons)
        End If
        ' Only the polygon list is cleared here; the markers of this overlay, which include the
        ' download corner pins, are left in place.
        m_overlayPolygons.Polygons.Clear()

        ' add marker overlay
        If m_overlayMarkers Is Nothing Then
            m_overlayMarkers = New GMap.NET.WindowsForms.GMapOverlay("Markers")
            GMap1.Overlays.Add(m_overlayMarkers)
        End If

        ' add overlay for forsquare markers
        If m_overlayForsquareMarkers Is Nothing Then
            m_overlayForsquareMarkers = New GMap.NET.WindowsForms.GMapOverlay("ForsquareMarkers")
            GMap1.Overlays.Add(m_overlayForsquareMarkers)
        End If

        If m_overlayRoutes Is Nothing Then
            m_overlayRoutes = New GMap.NET.WindowsForms.GMapOverlay("Routes")
            GMap1.Overlays.Add(m_overlayRoutes)
        End If
        ' Clearing runs after all overlays exist, so on the first call these lists are simply
        ' empty.
        m_overlayMarkers.Markers.Clear()
        m_overlayForsquareMarkers.Markers.Clear()
        m_overlayRoutes.Routes.Clear()

        ' The marker is built at the control's present position, so the following assignment to
        ' Position keeps the view where it was and only the zoom changes.
        m_CurrentMarker = New GMap.NET.WindowsForms.Markers.GMapMarkerImage(GMap1.Position, My.Resources.Arrow16)
        m_overlayMarkers.Markers.Add(m_CurrentMarker)

        GMap1.Position = m_CurrentMarker.Position
        GMap1.Zoom = 3


    End Sub

    ''' <summary>
    ''' On first read, creates a Pin2 pin at the current marker's position with tooltips off and
    ''' adds it to the polygon overlay; this needs Reset first because it reads m_CurrentMarker and
    ''' m_overlayPolygons. The setter only replaces the field and adds the new marker to no overlay.
    ''' </summary>
    Public Property TopLeftMarker As GMap.NET.WindowsForms.GMapMarker
        Get
            If m_TopLeftMarker Is Nothing Then
                m_TopLeftMarker = New PinMarker(m_CurrentMarker.Position)
                CType(m_TopLeftMarker, PinMarker).PinType = PinMarker.PinTypeEnum.Pin2
                m_TopLeftMarker.ToolTipMode = MarkerTooltipMode.Never
                m_overlayPolygons.Markers.Add(m_TopLeftMarker)
            End If
            Return m_TopLeftMarker
        End Get
        Set(ByVal value As GMap.NET.WindowsForms.GMapMarker)
            m_TopLeftMarker = value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy creation as TopLeftMarker, so both pins start at the same spot until one is moved.
    ''' </summary>
    Public Property BottomRightMarker As GMap.NET.WindowsForms.GMapMarker
        Get
            If m_BottomRightMarker Is Nothing Then
                m_BottomRightMarker = New PinMarker(m_CurrentMarker.Position)
                CType(m_BottomRightMarker, PinMarker).PinType = PinMarker.PinTypeEnum.Pin2
                m_BottomRightMarker.ToolTipMode = MarkerTooltipMode.Never
                m_overlayPolygons.Markers.Add(m_BottomRightMarker)
            End If
            Return m_BottomRightMarker
        End Get
        Set(ByVal value As GMap.NET.WindowsForms.GMapMarker)
            m_BottomRightMarker = value
        End Set
    End Property

    Public ReadOnly Property CurrentMarker As GMap.NET.WindowsForms.GMapMarker
        Get
            Return m_CurrentMarker
        End Get
    End Property

    ''' <summary>
    ''' True only when both corner fields exist and neither position is empty; reading the fields
    ''' rather than the properties keeps this check from creating pins.
    ''' </summary>
    Public ReadOnly Property IsDownloadAreaSelectd As Boolean
        Get
            If m_TopLeftMarker Is Nothing OrElse m_TopLeftMarker.Position.IsEmpty OrElse
                m_BottomRightMarker Is Nothing OrElse m_BottomRightMarker.Position.IsEmpty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    ''' <summary>
    ''' Asks for a file name and, when the user confirms, writes a Map root with CurrentPosition, an
    ''' optional DownloadArea, Markers and Routes. Cancelling the dialog writes nothing.
    ''' </summary>
    Public Sub SaveProject()

        Using dlg As New SaveFileDialog
            ' A new NumberFormatInfo uses "." as decimal separator, so coordinates are written the
            ' same way whatever the user's culture; LoadProject parses with the same settings.
            Dim nfi As New System.Globalization.NumberFormatInfo
            nfi.NumberGroupSeparator = "."

            dlg.Filter = "Ultimate Maps Downloader XML File (*.xml)|*.xml"
            dlg.FileName = "Map"
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

                MyAppContext.StatusBarText = "Saving: " & dlg.FileName

                Dim doc As New Xml.XmlDocument
                doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", ""))
                Dim eMap = doc.CreateElement("Map")

                eMap.SetAttribute("Application", "Ultimate Maps Downloader")
                eMap.SetAttribute("ApplicationVersion", "2.0")
                eMap.SetAttribute("ApplicationUrl", "www.mapvendor.example")

                doc.AppendChild(eMap)
                Dim eCurrentPosition = doc.CreateElement("CurrentPosition")
                eCurrentPosition.SetAttribute("Lat", GMap1.Position.Lat.ToString(nfi))
                eCurrentPosition.SetAttribute("Lng", GMap1.Position.Lng.ToString(nfi))
                eCurrentPosition.SetAttribute("Zoom", GMap1.Zoom)
                ' The provider is stored as the name of its map type enum value (format "G"), and
                ' LoadProject parses that name back without regard to case.
                eCurrentPosition.SetAttribute("MapServer", GmapMapProvider2UmdMapType(GMap1.MapProvider).ToString("G"))
                eMap.AppendChild(eCurrentPosition)

                ' The rectangle is written only when both corners are set; otherwise DownloadArea
                ' is omitted and LoadProject skips it.
                If IsDownloadAreaSelectd Then
                    Dim eDownloadArea = doc.CreateElement("DownloadArea")
                    eDownloadArea.SetAttribute("Lat1", m_TopLeftMarker.Position.Lat.ToString(nfi))
                    eDownloadArea.SetAttribute("Lng1", m_TopLeftMarker.Position.Lng.ToString(nfi))
                    eDownloadArea.SetAttribute("Lat2", m_BottomRightMarker.Position.Lat.ToString(nfi))
                    eDownloadArea.SetAttribute("Lng2", m_BottomRightMarker.Position.Lng.ToString(nfi))
                    eMap.AppendChild(eDownloadArea)
                End If

                Dim eMarkers = doc.CreateElement("Markers")
                eMap.AppendChild(eMarkers)

                For i1 = 0 To m_overlayMarkers.Markers.Count - 1
                    ' Skips the position marker and any Foursquare marker, so only user and
                    ' imported markers are saved.
                    If m_overlayMarkers.Markers(i1) Is m_CurrentMarker Then Continue For
                    If TypeOf m_overlayMarkers.Markers(i1) Is FoursquareMarker Then Continue For

                    Dim eMarker = doc.CreateElement("Marker")
                    eMarker.SetAttribute("Lat", m_overlayMarkers.Markers(i1).Position.Lat.ToString(nfi))
                    eMarker.SetAttribute("Lng", m_overlayMarkers.Markers(i1).Position.Lng.ToString(nfi))
                    ' Tabs are replaced by the token &vbTab; and LoadProject reverses the
                    ' replacement.
                    eMarker.SetAttribute("Text", m_overlayMarkers.Markers(i1).ToolTipText.Replace(vbTab, "&vbTab;"))
                    eMarker.SetAttribute("TooltipAlwaysVisible", IIf(m_overlayMarkers.Markers(i1).ToolTipMode = MarkerTooltipMode.Always, "True", "False"))

                    ' Category, name and URL exist only on UmdMarker; other marker types are saved
                    ' with position, text and tooltip mode alone.
                    If TypeOf m_overlayMarkers.Markers(i1) Is UmdMarker Then
                        eMarker.SetAttribute("POI", CType(m_overlayMarkers.Markers(i1), UltimateMapsDownloader.UmdMarker).Category)
                        eMarker.SetAttribute("Name", CType(m_overlayMarkers.Markers(i1), UltimateMapsDownloader.UmdMarker).MarkerName)
                        eMarker.SetAttribute("URL", CType(m_overlayMarkers.Markers(i1), UltimateMapsDownloader.UmdMarker).URL)
                    End If
                    eMarkers.AppendChild(eMarker)
                Next


                Dim eRoutes = doc.CreateElement("Routes")
                eMap.AppendChild(eRoutes)

                ' Only the two endpoints of each route are saved, not its path points; loading
                ' rebuilds the path with a routing request.
                For i1 = 0 To m_overlayRoutes.Routes.Count - 1
                    Dim eRoute = doc.CreateElement("Route")
                    eRoute.SetAttribute("FromLat", m_overlayRoutes.Routes(i1).From.Value.Lat.ToString(nfi))
                    eRoute.SetAttribute("FromLng", m_overlayRoutes.Routes(i1).From.Value.Lng.ToString(nfi))
                    eRoute.SetAttribute("ToLat", m_overlayRoutes.Routes(i1).To.Value.Lat.ToString(nfi))
                    eRoute.SetAttribute("ToLng", m_overlayRoutes.Routes(i1).To.Value.Lng.ToString(nfi))
                    eRoutes.AppendChild(eRoute)
                Next

                doc.Save(dlg.FileName)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Reads a project written by SaveProject and adds its content to whatever the overlays already
    ''' hold, so callers wanting a fresh map call Reset first; Reset is needed anyway because
    ''' m_CurrentMarker and the overlays must exist. A missing Map or CurrentPosition element, or a
    ''' malformed number, raises an exception, and any change made before the failing step stays
    ''' applied.
    ''' </summary>
    Public Sub LoadProject(ByVal fname As String)

        Dim doc As New Xml.XmlDocument
        ' With no resolver, external resources such as DTDs are not fetched while the file loads.
        doc.XmlResolver = Nothing
        doc.Load(fname)
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberGroupSeparator = "."

        Dim eMap = CType(doc.SelectSingleNode("Map"), Xml.XmlElement)
        Dim eCurrentPosition = CType(eMap.SelectSingleNode("CurrentPosition"), Xml.XmlElement)
        Dim eDownloadArea = CType(eMap.SelectSingleNode("DownloadArea"), Xml.XmlElement)
        Dim eMarkerList = eMap.SelectNodes("Markers/Marker")
        Dim eRouteList = eMap.SelectNodes("Routes/Route")

        ' Parsing through Decimal with nfi and then converting to Double reads the "." format that
        ' SaveProject writes.
        GMap1.Position = New PointLatLng(Convert.ToDouble(decimal.Parse(eCurrentPosition.GetAttribute("Lat"), nfi)), Convert.ToDouble(decimal.Parse(eCurrentPosition.GetAttribute("Lng"), nfi)))

        m_CurrentMarker.Position = GMap1.Position

        GMap1.Zoom = Integer.Parse(eCurrentPosition.GetAttribute("Zoom"))
        ' Enum.Parse with ignoreCase True accepts the MapTypeFlag name from the MapServer
        ' attribute; an unknown name throws.
        GMap1.MapProvider = UmdMapType2GmapMapProvider(System.Enum.Parse(GetType(Enums.MapTypeFlag), eCurrentPosition.GetAttribute("MapServer"), True))

        'Map area
        If (eDownloadArea IsNot Nothing) Then
            ' Reading TopLeftMarker and BottomRightMarker creates their pins when missing, then
            ' moves them to the saved corners.
            TopLeftMarker.Position = New PointLatLng(Convert.ToDouble(decimal.Parse(eDownloadArea.GetAttribute("Lat1"), nfi)), Convert.ToDouble(decimal.Parse(eDownloadArea.GetAttribute("Lng1"), nfi)))
            BottomRightMarker.Position = New PointLatLng(Convert.ToDouble(decimal.Parse(eDownloadArea.GetAttribute("Lat2"), nfi)), Convert.ToDouble(decimal.Parse(eDownloadArea.GetAttribute("Lng2"), nfi)))
        End If

        'Markers
        If (eMarkerList IsNot Nothing) Then
            ' Every saved marker comes back as a UmdMarker, even if it had another type when
            ' saved; GetAttribute returns an empty string for any absent attribute.
            For Each eMarker As Xml.XmlElement In eMarkerList
                Dim p As New PointLatLng(Convert.ToDouble(decimal.Parse(eMarker.GetAttribute("Lat"), nfi)), Convert.ToDouble(decimal.Parse(eMarker.GetAttribute("Lng"), nfi)))
                Dim marker As New UmdMarker(p)
                marker.ToolTipMode = MarkerTooltipMode.Never
                marker.ToolTipText = eMarker.GetAttribute("Text").Replace("&vbTab;", vbTab)
                marker.Category = eMarker.GetAttribute("POI")
                marker.MarkerName = eMarker.GetAttribute("Name")
                marker.URL = eMarker.GetAttribute("URL")
                ' The Never set above is replaced here by the saved TooltipAlwaysVisible value.
                marker.ToolTipMode = IIf(eMarker.GetAttribute("TooltipAlwaysVisible") = "True", MarkerTooltipMode.Always, MarkerTooltipMode.Never)
                m_overlayMarkers.Markers.Add(marker)
            Next
        End If

        'Routes
        If eRouteList IsNot Nothing Then
            ' Each saved route is requested again with the current avoid-highways and walking
            ' settings and the loaded zoom, so the rebuilt path can differ from the saved one. A
            ' route that comes back with no result is skipped together with its pins.
            For i = 0 To eRouteList.Count - 1
                Dim eRoute As System.Xml.XmlElement = eRouteList.Item(i)
                Dim p1 As New GMap.NET.PointLatLng(Convert.ToDouble(decimal.Parse(eRoute.GetAttribute("FromLat"), nfi)), Convert.ToDouble(decimal.Parse(eRoute.GetAttribute("FromLng"), nfi)))
                Dim p2 As New GMap.NET.PointLatLng(Convert.ToDouble(decimal.Parse(eRoute.GetAttribute("ToLat"), nfi)), Convert.ToDouble(decimal.Parse(eRoute.GetAttribute("ToLng"), nfi)))

                Dim rp As GMap.NET.RoutingProvider = GMapProviders.GoogleMap
                Dim route As MapRoute = rp.GetRoute(p1, p2, MyAppSettings.RoutesAvoidHighways, MyAppSettings.RoutesWalkingMode, GMap1.Zoom)


                If Not route Is Nothing Then
                    Dim r As New GMapRoute(route.Points, route.Name)
                    r.Stroke.Color = Drawing.Color.Navy
                    r.Tag = "route"
                    r.IsHitTestVisible = True

                    m_overlayRoutes.Routes.Add(r)

                    Dim m As PinMarker = New PinMarker(p1)
                    ' Only the first route gets a start pin; a later route starts at the previous
                    ' end, so it gets an end-style pin. Example: routes A→B and B→C give a start
                    ' pin at A and end pins at B, B and C.
                    If i = 0 Then
                        m.PinType = PinMarker.PinTypeEnum.PinRouteStart
                    Else
                        m.PinType = PinMarker.PinTypeEnum.PinRouteEnd
                    End If
                    m.ToolTipMode = MarkerTooltipMode.Never
                    m.ToolTipText = GetLocationInfo(m.Position)
                    m_overlayRoutes.Markers.Add(m)

                    Dim marker2 As PinMarker = New PinMarker(p2)
                    marker2.PinType = PinMarker.PinTypeEnum.PinRouteEnd
                    marker2.ToolTipMode = MarkerTooltipMode.Never
                    ' The end tooltip joins the reverse-geocoded text with the route distance,
                    ' grouped and with two decimals; 1234.5 becomes "1,234.50 km" under an English
                    ' culture.
                    marker2.ToolTipText = GetLocationInfo(marker2.Position) & " (" & route.Distance.ToString("#,##0.00") & " km)"
                    m_overlayRoutes.Markers.Add(marker2)

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears all routes and their pins only when there is something to clear and the user
    ''' confirms; the start and end fields are reset with them, so the next point starts a new
    ''' route.
    ''' </summary>
    Public Sub ClearRoute()
        If Routes.Routes.Count > 0 Then
            If ShowConfirm("Do you want to clear previous route?", "Ultimate Maps Downloader") Then
                Routes.Routes.Clear()
                Routes.Markers.Clear()
                m_RouteStart = Nothing
                m_RouteEnd = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a new route at position. When a finished segment exists, the user may clear the old
    ''' routes; either way the old start is dropped and a fresh start pin is added, so declining
    ''' leaves the old routes visible next to the new start. When only a start exists, that pin is
    ''' moved instead. The end is always forgotten, so the next AddPointToRoute measures from this
    ''' start.
    ''' </summary>
    Public Sub SetRouteStart(ByVal position As PointLatLng)
        If m_RouteStart IsNot Nothing AndAlso m_RouteEnd IsNot Nothing Then
            If ShowConfirm("Do you want to clear previous route?", "Ultimate Maps Downloader") Then
                Routes.Routes.Clear()
                Routes.Markers.Clear()
            End If
            m_RouteStart = Nothing
        End If
        m_RouteEnd = Nothing
        If m_RouteStart Is Nothing Then
            m_RouteStart = New PinMarker(position)
            CType(m_RouteStart, PinMarker).PinType = PinMarker.PinTypeEnum.PinRouteStart
            m_RouteStart.ToolTipMode = GMap.NET.WindowsForms.MarkerTooltipMode.Never
            m_RouteStart.ToolTipText = GetLocationInfo(m_RouteStart.Position)
            Routes.Markers.Add(m_RouteStart)
        Else
            m_RouteStart.Position = position
        End If
    End Sub

    ''' <summary>
    ''' Adds a segment from the last end pin, or from the start when there is no end yet, to
    ''' position, and makes the new pin the end. Example: clicks A, B, C give start A, then segment
    ''' A→B with end B, then B→C with end C, and pin B stays on the map. The first call only sets
    ''' the start and returns True. When the routing provider returns no route, a warning is shown
    ''' and the function returns its default False.
    ''' </summary>
    Public Function AddPointToRoute(ByVal position As PointLatLng) As Boolean
        If m_RouteStart Is Nothing Then
            'This is the first point
            SetRouteStart(position)
            Return True
        Else
            Dim p1 As GMap.NET.PointLatLng
            If m_RouteEnd Is Nothing Then
                p1 = m_RouteStart.Position
            Else
                p1 = m_RouteEnd.Position
            End If

            Dim p2 As GMap.NET.PointLatLng = position

            Dim rp As GMap.NET.RoutingProvider = GMapProviders.GoogleMap
            Dim route As MapRoute = rp.GetRoute(p1, p2, MyAppSettings.RoutesAvoidHighways, MyAppSettings.RoutesWalkingMode, GMap1.Zoom)

            If Not route Is Nothing Then
                Dim r As New GMapRoute(route.Points, route.Name)
                r.Stroke.Color = Drawing.Color.Navy
                r.Tag = "route"
                r.IsHitTestVisible = True
                m_overlayRoutes.Routes.Add(r)

                Dim marker2 As PinMarker = New PinMarker(p2)
                marker2.PinType = PinMarker.PinTypeEnum.PinRouteEnd
                marker2.ToolTipMode = GMap.NET.WindowsForms.MarkerTooltipMode.Never
                marker2.ToolTipText = GetLocationInfo(marker2.Position) & " (" & route.Distance.ToString("#,##0.00") & " km)"
                m_overlayRoutes.Markers.Add(marker2)

                ' The returned route can begin and end away from the clicked points, so the start
                ' pin moves to the route's start on the first segment and the end pin to the
                ' route's end.
                If m_RouteEnd Is Nothing Then m_RouteStart.Position = route.From
                m_RouteEnd = marker2

                m_RouteEnd.Position = route.To
                Return True
            Else
                ShowWarning("We're sorry: we're unable to generate this route. We found no results for the locations you provided.", "Ultimate Maps Downloader")
            End If
        End If
    End Function

    ''' <summary>
    ''' Searches Foursquare venues around p with a radius argument of 800, the given limit, an
    ''' optional category id and the browse intent. Each venue whose position is not yet on the
    ''' Foursquare overlay gets one FoursquareMarker. A response code other than 200 is raised as a
    ''' WebException carrying the code, error type and detail.
    ''' </summary>
    Public Sub Foursquare_GetNearbyVenues(ByVal p As GMap.NET.PointLatLng, Optional ByVal CategoryId As String = "", Optional ByVal limit As Integer = 50)

        Dim fs As New AlreLor.FoursquareNET.FourSquareApi
        ' The stored client id and secret pass through QuickDecrypt before each request.
        fs.ClientId = QuickDecrypt(MyAppSettings.FoursquareClientID)
        fs.ClientSecret = QuickDecrypt(MyAppSettings.FoursquareClientSecret)

        Dim rv As AlreLor.FoursquareNET.Schema.RootObjectVenues = fs.VenuesSearch(p.Lat, p.Lng, 800, limit, CategoryId, "", "browse")

        If rv.meta.code <> 200 Then
            Throw New WebException(rv.meta.code & " " & rv.meta.errorType & ": " & rv.meta.errorDetail)
        End If

        For i = 0 To rv.response.venues.Count - 1
            Dim v1 = rv.response.venues(i)
            If Not (v1 Is Nothing) Then
                ' p is reused for the venue position; the caller's value is untouched because it
                ' is passed ByVal.
                p = New PointLatLng(v1.location.lat, v1.location.lng)

                Dim exists = False
                ' Duplicates are found by exact position equality, so a venue that turns up again
                ' in a later search adds no second marker.
                For j = 0 To m_overlayForsquareMarkers.Markers.Count - 1
                    If m_overlayForsquareMarkers.Markers(j).Position = p Then
                        exists = True
                        Exit For
                    End If
                Next
                If exists Then Continue For

                Dim m As New FoursquareMarker(v1)
                m_overlayForsquareMarkers.Markers.Add(m)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Shared by all instances, so categories are fetched at most once per process after a request
    ''' succeeds; a failed request throws before the cache is set, so the next call tries again.
    ''' </summary>
    Private Shared m_FoursquareCategoriesCache As List(Of AlreLor.FoursquareNET.Schema.Category) = Nothing

    Public Function Foursquare_GetVenuesCategories() As List(Of AlreLor.FoursquareNET.Schema.Category)
        If Not (m_FoursquareCategoriesCache Is Nothing) Then Return m_FoursquareCategoriesCache

        Dim fs As New AlreLor.FoursquareNET.FourSquareApi
        fs.ClientId = QuickDecrypt(MyAppSettings.FoursquareClientID)
        fs.ClientSecret = QuickDecrypt(MyAppSettings.FoursquareClientSecret)

        Dim rv As AlreLor.FoursquareNET.Schema.RootObjectVenuesCategories = fs.GetVenueCategories()

        If rv.meta.code <> 200 Then
            Throw New WebException(rv.meta.code & " " & rv.meta.errorType & ": " & rv.meta.errorDetail)
        End If

        m_FoursquareCategoriesCache = rv.response.categories
        Return m_FoursquareCategoriesCache

    End Function

    ''' <summary>
    ''' Searches tips around p and attaches each tip to a marker for its venue: a Foursquare marker
    ''' already at the same position is reused, otherwise a new marker is created with a "Tips:"
    ''' heading. Tips without a venue are ignored, and a non-200 response is raised as a
    ''' WebException.
    ''' </summary>
    Public Sub Foursquare_GetNearbyTips(ByVal p As GMap.NET.PointLatLng, Optional ByVal limit As Integer = 500)

        Dim fs As New AlreLor.FoursquareNET.FourSquareApi
        fs.ClientId = QuickDecrypt(MyAppSettings.FoursquareClientID)
        fs.ClientSecret = QuickDecrypt(MyAppSettings.FoursquareClientSecret)

        Dim rv As AlreLor.FoursquareNET.Schema.RootObjectTips = fs.TipsSearch(p.Lat, p.Lng, limit, "")

        If rv.meta.code <> 200 Then
            Throw New WebException(rv.meta.code & " " & rv.meta.errorType & ": " & rv.meta.errorDetail)
        End If

        If rv.response.tips.Count > 0 Then
            For i = 0 To rv.response.tips.Count - 1
                Dim t1 = rv.response.tips(i)
                If Not (t1.venue Is Nothing) Then
                    Dim v1 = t1.venue
                    p = New PointLatLng(v1.location.lat, v1.location.lng)

                    Dim m As FoursquareMarker = Nothing
                    Dim exists = False
                    For j = 0 To m_overlayForsquareMarkers.Markers.Count - 1
                        If m_overlayForsquareMarkers.Markers(j).Position = p Then
                            m = m_overlayForsquareMarkers.Markers(j)
                            exists = True
                            Exit For
                        End If
                    Next

                    If Not exists Then
                        m = New FoursquareMarker(v1)
                        m.ToolTipText &= vbCrLf & vbCrLf & "Tips:"
                        m_overlayForsquareMarkers.Markers.Add(m)
                    End If

                    ' A tip is appended on its own line only if its text does not already occur in
                    ' the tooltip, so repeated searches add no duplicate lines; a tip whose text
                    ' is part of the existing tooltip text is skipped as well.
                    If m.ToolTipText.IndexOf(t1.text) < 0 Then
                        m.ToolTipText &= vbCrLf
                        m.ToolTipText &= t1.text
                    End If

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reverse-geocodes position through the Google provider and returns two lines: the part of the
    ''' address after the last comma, then the part before it. Example: "Street 1, Town, Region"
    ''' gives "Region" and "Street 1, Town". An address without a comma gives the address and the
    ''' coordinates, and no result gives "Location Info" and the coordinates.
    ''' </summary>
    Public Function GetLocationInfo(ByVal position As PointLatLng) As String

        Dim address As New Placemark
        Dim status As GeoCoderStatusCode
        Dim pls As Object = GMap.NET.MapProviders.GMapProviders.GoogleMap.GetPlacemark(position, status)

        If status = GeoCoderStatusCode.G_GEO_SUCCESS AndAlso Not pls Is Nothing Then
            address = CType(pls, Placemark)
        End If

        Dim data1 As String = ""
        Dim data2 As String = ""

        If (address.Address IsNot Nothing) AndAlso Not (address.Address = "") Then
            ' Surrounding double quotes are removed before splitting.
            Dim d = address.Address.Trim(""""c)
            If d.LastIndexOf(",") >= 0 Then
                data1 = d.Substring(d.LastIndexOf(",") + 1).Trim()
                data2 = d.Substring(0, d.LastIndexOf(",")).Trim()
            Else
                data1 = address.Address.Trim(""""c)
                data2 = position.ToString()
            End If
        Else
            data1 = "Location Info"
            data2 = position.ToString()
        End If

        Return data1 & vbCrLf & data2

    End Function

    ''' <summary>
    ''' Adds a UmdMarker at position to the Markers overlay and returns it. The first line of
    ''' GetLocationInfo becomes its name and the rest its description; when the text has no line
    ''' break, the name stays "Location" and the description is the whole text.
    ''' </summary>
    Public Function AddMarker(ByVal position As PointLatLng) As GMap.NET.WindowsForms.GMapMarker

        Dim marker As New UmdMarker(position)
        marker.ToolTipMode = MarkerTooltipMode.Never
        Dim locinfo = GetLocationInfo(marker.Position)
        Dim name As String = "Location"
        Dim description As String = locinfo
        If locinfo.IndexOf(vbCrLf) >= 0 Then
            name = locinfo.Substring(0, locinfo.IndexOf(vbCrLf))
            ' Adding 2 skips both characters of the CR LF pair.
            description = locinfo.Substring(locinfo.IndexOf(vbCrLf) + 2)
        End If
        marker.MarkerName = name
        marker.MarkerDescription = description

        m_overlayMarkers.Markers.Add(marker)
        Return marker

    End Function


    ''' <summary>
    ''' Builds a non-draggable UmdMarker from a GPX waypoint and adds it to the given overlay. The
    ''' description lists description, elevation, geoid height, time, symbol and type, each on its
    ''' own line, and the URL is the text of the first link when one exists.
    ''' </summary>
    Public Function AddMarker(ByVal p As GMap.NET.wptType, ByVal overlay As GMap.NET.WindowsForms.GMapOverlay) As GMap.NET.WindowsForms.GMapMarker

        Dim marker As New UmdMarker(p)
        marker.ToolTipMode = MarkerTooltipMode.Never
        marker.CanDragMarker = False

        Dim sb As New System.Text.StringBuilder
        sb.Append("Description: " & p.desc)
        sb.Append(vbCrLf)
        sb.Append("Elevation: " & p.ele)
        sb.Append(vbCrLf)
        sb.Append("Height: " & p.geoidheight)
        sb.Append(vbCrLf)
        sb.Append("Time: " & p.time)
        sb.Append(vbCrLf)
        sb.Append("Symbol: " & p.sym)
        sb.Append(vbCrLf)
        sb.Append("Type: " & p.type)

        marker.MarkerName = p.name
        marker.MarkerDescription = sb.ToString()
        marker.Category = p.type

        If Not (p.link Is Nothing) AndAlso (p.link.Count > 0) Then
            marker.URL = p.link(0).text
        End If

        overlay.Markers.Add(marker)
        Return marker

    End Function

    ''' <summary>
    ''' Loads a GPX file into the overlays. Each route becomes a solid magenta line with start, end
    ''' and some intermediate waypoint markers; tracks become blue dotted lines with one start and
    ''' one end marker overall; waypoints become markers on Markers. The view then fits the routes
    ''' when any route or track was read, or else the markers.
    ''' </summary>
    Public Sub ImportGPX(ByVal filename As String)

        Dim hasroute = False
        Dim haswaypoint = False

        Dim data = System.IO.File.ReadAllText(filename)
        Dim gpx As gpxType
        Dim doc1 As New Xml.XmlDocument
        doc1.XmlResolver = Nothing
        doc1.LoadXml(data)
        ' The root's version and xmlns attributes are rewritten so that the text passed to
        ' DeserializeGPX declares GPX 1.1, whatever the file itself declared.
        doc1.DocumentElement.SetAttribute("version", "1.1")
        doc1.DocumentElement.SetAttribute("xmlns", "http://www.topografix.com/GPX/1/1")
        gpx = GMap1.Manager.DeserializeGPX(doc1.OuterXml)

        If Not (gpx Is Nothing) Then

            'Routes
            If Not (gpx.rte Is Nothing) AndAlso (gpx.rte.Length > 0) Then
                hasroute = True
                For Each rte In gpx.rte

                    Dim laList2 As New List(Of PointLatLng)
                    Dim i As Object = 0
                    ' Intermediate markers go on every t-th point, where t is a tenth of the point
                    ' count rounded, and Math.Round rounds halves to even. Example: 25 points give
                    ' t = 2 (2.5 rounds to 2) and markers at indexes 2, 4 … 22. With 5 or fewer
                    ' points t rounds to 0 and is set to 3.
                    Dim t As Integer = Math.Round(rte.rtept.Count / 10)
                    If t = 0 Then t = 3
                    For Each wpt In rte.rtept
                        laList2.Add(New PointLatLng(Convert.ToDouble(wpt.lat), Convert.ToDouble(wpt.lon)))
                        ' The first and last points are skipped here because they get their own
                        ' Start and End markers below.
                        If i <> rte.rtept.Count - 1 AndAlso i <> 0 AndAlso (i Mod t) = 0 Then
                            AddMarker(wpt, Routes)
                        End If
                        i += 1
                    Next
                    ' Setting type before AddMarker makes it the marker's Category and the last
                    ' line of its description.
                    rte.rtept(0).type = "Start"
                    AddMarker(rte.rtept(0), Routes)
                    rte.rtept(rte.rtept.Count - 1).type = "End"
                    AddMarker(rte.rtept(rte.rtept.Count - 1), Routes)

                    ' add new route to map
                    Dim newRoute As GMapRoute = New GMapRoute(laList2, String.Empty)
                    newRoute.Stroke = New Pen(Drawing.Color.DarkMagenta)
                    newRoute.Stroke.Width = 4
                    newRoute.IsHitTestVisible = True
                    newRoute.Tag = "gpxrte"
                    ' set dot style
                    newRoute.Stroke.DashStyle = Drawing2D.DashStyle.Solid

                    Routes.Routes.Add(newRoute)
                Next
            End If

            'Tracks
            If Not (gpx.trk Is Nothing) AndAlso (gpx.trk.Length > 0) Then
                hasroute = True
                ' tt counts points across all tracks, so startpt is the first point of the first
                ' track and endpt the last point of the last track, which gives a single start
                ' marker and a single end marker for all tracks.
                Dim tt As Integer = 0
                Dim endpt As GMap.NET.wptType = Nothing
                Dim startpt As GMap.NET.wptType = Nothing

                For Each trk As Object In gpx.trk
                    Dim laList2 As New List(Of PointLatLng)
                    ' trk is typed Object, so trkseg is reached through late binding.
                    For Each trkseg As GMap.NET.trksegType In trk.trkseg
                        For Each wpt In trkseg.trkpt
                            If tt = 0 Then startpt = wpt
                            laList2.Add(New PointLatLng(Convert.ToDouble(wpt.lat), Convert.ToDouble(wpt.lon)))
                            tt += 1
                            endpt = wpt
                        Next
                    Next
                    ' add new route to map
                    Dim newRoute As GMapRoute = New GMapRoute(laList2, String.Empty)
                    newRoute.Stroke = New Pen(Drawing.Color.Blue)
                    newRoute.Stroke.Width = 4
                    newRoute.IsHitTestVisible = True
                    newRoute.Tag = "gpxtrk"
                    ' set dot style
                    newRoute.Stroke.DashStyle = Drawing2D.DashStyle.Dot
                    Routes.Routes.Add(newRoute)
                Next

                If Not (endpt Is Nothing) Then
                    endpt.type = "End"
                    AddMarker(endpt, Routes)
                End If

                If Not (startpt Is Nothing) Then
                    startpt.type = "Start"
                    AddMarker(startpt, Routes)
                End If

            End If

            'Waypoints
            If Not (gpx.wpt Is Nothing) AndAlso (gpx.wpt.Length > 0) Then
                haswaypoint = True
                For Each wpt In gpx.wpt
                    AddMarker(wpt, Markers)
                Next
            End If

            If hasroute Then
                GMap1.ZoomAndCenterRoutes(Nothing)
            ElseIf haswaypoint Then
                GMap1.ZoomAndCenterMarkers(Nothing)
            End If

        Else
            ShowWarning("There is no GPX data in the file", "Ultimate Maps Downloader")
        End If

    End Sub

    ''' <summary>
    ''' Writes the Markers overlay and all routes to a GPX file. Only UmdMarker items become
    ''' waypoints, which leaves out the position marker; a marker that carries a stored waypoint
    ''' writes that waypoint, otherwise a new one with latitude, longitude, name and type. Pins on
    ''' the Routes overlay are not written.
    ''' </summary>
    Public Sub ExportGPX(ByVal filename As String)

        Dim hasroute = False
        Dim haswaypoint = False

        Dim gpx As New gpxType


        If Markers.Markers.Count > 0 Then

            Dim wps = New List(Of GMap.NET.wptType)
            For Each marker In Markers.Markers
                If TypeOf marker Is UmdMarker Then
                    Dim m = CType(marker, UmdMarker)
                    If m.m_wptWaypoint Is Nothing Then
                        Dim w As New GMap.NET.wptType()
                        w.lat = m.Position.Lat
                        w.lon = m.Position.Lng
                        w.name = m.MarkerName
                        w.type = m.Category
                        wps.Add(w)
                    Else
                        wps.Add(m.m_wptWaypoint)
                    End If
                End If
            Next
            gpx.wpt = wps.ToArray()

        End If

        ' Every line on the Routes overlay, planned routes and imported tracks alike, is written
        ' as a GPX route of bare points, so an exported track comes back as a route on the next
        ' import.
        If Routes.Routes.Count > 0 Then

            Dim rtes = New List(Of GMap.NET.rteType)
            For Each route In Routes.Routes
                Dim rpt As New List(Of GMap.NET.wptType)
                For Each pt In route.Points
                    Dim w As New GMap.NET.wptType()
                    w.lat = pt.Lat
                    w.lon = pt.Lng
                    rpt.Add(w)
                Next
                Dim rt As New GMap.NET.rteType
                rt.rtept = rpt.ToArray()
                rtes.Add(rt)
            Next
            gpx.rte = rtes.ToArray()

        End If

        Dim gpxstr = GMap1.Manager.SerializeGPX(gpx)
        ' WriteAllText replaces any existing file of that name.
        System.IO.File.WriteAllText(filename, gpxstr)

    End Sub

    End Class
