' Hosts an interactive map window: it creates a GMap.NET map control at load, builds a UmdProject
' around it to hold the marker, route, polygon and Foursquare overlays, and fills the DevExpress
' ribbon galleries for map providers, zoom levels, point-of-interest icons and Foursquare
' categories. The mouse handlers move a shared current marker, track a draggable marker, and
' remember which marker or route opened a context menu. One ribbon click handler then dispatches
' on the item's tag or caption and acts on that remembered target or on the current marker.
' SetMapStatus brings the status bar and ribbon back in step after each zoom or provider change,
' and printing sends a snapshot of the map through the DevExpress printing system.
#Region "Imports"

Imports System.Text
Imports System.Collections.Generic
Imports System.IO
Imports System.Drawing
Imports System.Linq
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders

Imports DevExpress.Utils
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars.Ribbon.Gallery
Imports DevExpress.XtraBars

#End Region

''' <summary>
''' The handlers dereference GMap1 and UmdProject without null checks, so they rely on frmMap_Load
''' having created both before any user input arrives.
''' </summary>
Public Class frmMap

#Region "Locals"

  Private m_DefaultZoom As Integer = 12
  ''' <summary>
  ''' Marker whose hover hint is on screen. While it is set, hover-driven calls to ShowMarkerInfo
  ''' return early, so a second marker cannot replace the hint until HideLocationInfo clears it.
  ''' </summary>
  Private m_ToolTipLastLocation As GMapMarker = Nothing
  ''' <summary>
  ''' True from the first tile-load start until the next load-complete, so the main form's working
  ''' animation is switched once per burst of tiles rather than once per tile.
  ''' </summary>
  Private m_TilesDownloading As Boolean = False

#End Region

#Region "Public Propeties"

  ''' <summary>
  ''' Assigned in frmMap_Load once the map control exists. Until then any member that reaches
  ''' through it throws.
  ''' </summary>
  Public UmdProject As UmdProject = Nothing
  ''' <summary>
  ''' Created on first use and bound to whatever GMap1 holds at that moment. frmMap_Load assigns
  ''' GMap1, so the first access has to come after Load.
  ''' </summary>
  Public ReadOnly Property Measure() As MapFunctionMeasure
    Get
      If m_MapFunctionMeasure Is Nothing Then
        m_MapFunctionMeasure = New MapFunctionMeasure(GMap1)
      End If
      Return m_MapFunctionMeasure
    End Get
  End Property

#End Region

#Region "Private Propeties"

  ''' <summary>
  ''' The getter parses both toolbar boxes with Double.Parse, so text that is not a number in the
  ''' current culture throws and the caller's Catch reports it. The setter writes numbers back into
  ''' the boxes. The "Go!" command reads this property, and mouse down and drag write it.
  ''' </summary>
  Private Property ToolbarLocation As PointLatLng
    Get
      Dim dbl_Lat As Double = Double.Parse(txtLat.EditValue)
      Dim dbl_Lng As Double = Double.Parse(txtLng.EditValue)
      Dim ret As PointLatLng = New PointLatLng(dbl_Lat, dbl_Lng)
      Return ret
    End Get
    Set(ByVal value As PointLatLng)
      txtLat.EditValue = value.Lat
      txtLng.EditValue = value.Lng
    End Set
  End Property

#End Region

#Region "Events"

#Region "Drawing Events"

  ''' <summary>
  ''' Marker whose context menu is open. OnMarkerClick sets it, the location and route menus clear
  ''' it, and every ribbon command clears it when done, so a command started outside a context menu
  ''' falls back to the current marker.
  ''' </summary>
  Private m_markerRightClick As GMapMarker = Nothing
  ''' <summary>
  ''' Route whose context menu is open, set by OnRouteClick. When it is set, the Foursquare commands
  ''' sample points along this route instead of querying once around the current marker.
  ''' </summary>
  Private m_routeRightClick As GMapRoute = Nothing

#Region "Map Functions"

  ''' <summary>
  ''' Backing field for Measure. GMap1_Paint reads it directly, so painting never creates the tool.
  ''' </summary>
  Private m_MapFunctionMeasure As MapFunctionMeasure = Nothing

#End Region

#Region "Print"

  ''' <summary>
  ''' Snapshot of the map drawn into the print detail area. Print disposes and clears it at the
  ''' start of each job, so every job captures a fresh image.
  ''' </summary>
  Private m_PrintImage As Image = Nothing

#End Region

  ''' <summary>
  ''' Turns the main form's working animation off when the window closes, so that closing during a
  ''' tile burst does not leave the animation running.
  ''' </summary>
  Private Sub frmMap_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    MyAppForms.MainForm.AnimationWorkingStoped = True
  End Sub

  Private Sub frmMap_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Try
      MyAppContext.StatusBarText = "Loading map form..."

      ' GMap1 is created here, and the UmdProject constructor, the lazy Measure tool and
      ' SetMapStatus all use it afterwards, so this assignment must come first.
      GMap1 = New GMap.NET.WindowsForms.GMapControl
      Me.Controls.Add(GMap1)
      GMap1.Dock = DockStyle.Fill

      ' With a debugger attached the view starts at the saved home position. Otherwise the
      ' position is left as the control starts it.
      If System.Diagnostics.Debugger.IsAttached Then
        GMap1.Position = New GMap.NET.PointLatLng(MyAppSettings.HomeLat, MyAppSettings.HomeLng)
      End If

      ' The project is built around this map control. Reset runs before any menu or status code
      ' reads the project's markers.
      UmdProject = New UmdProject(GMap1)
      UmdProject.Reset()

      ' Must run before SetMapStatus, which selects an entry of lstZoomLevels by index, and those
      ' entries are added in LoadTolbarMenuLists.
      LoadTolbarMenuLists()

      SetMapStatus()

      If 1 = 1 Or Not System.Diagnostics.Debugger.IsAttached Then
        LoadToolbarPOIs()
        ' Categories are fetched from Foursquare only when online. When working offline the
        ' Foursquare gallery stays empty.
        If MyAppSettings.WorkOffline = False Then
          ' The fetched top-level list is handed to the recursive loader with an empty name and
          ' id, which makes it the root group.
          Dim FSCats As List(Of AlreLor.FoursquareNET.Schema.Category) = UmdProject.Foursquare_GetVenuesCategories
          With galFSquare.Gallery
            .ImageSize = New Size(32, 32)
            .ShowItemText = True
            .ShowGroupCaption = True
            .SizeMode = DevExpress.XtraBars.Ribbon.GallerySizeMode.Vertical
            .ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.BottomCenter
            .ScrollMode = DevExpress.XtraBars.Ribbon.Gallery.GalleryScrollMode.Classic
            .ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.BottomCenter
            LoadFoursquareCategories("", "", FSCats)
          End With
        End If
      End If

      ' Tile loading itself drives the working animation through the tile start and complete
      ' events.
      MyAppContext.StatusBarText = "Loading map tiles..."
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Single handler for every ribbon and popup-menu item. The command key is the item's Tag when
  ''' one is set, otherwise its trimmed caption, so each Case string must match that text character
  ''' for character, spelling included. Every exception inside is routed to HandleException.
  ''' </summary>
  Private Sub RibbonControl1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RibbonControl1.ItemClick
    Try
      MyAppContext.StatusBarText = "Working..."

      Dim strTag As String = ""
      If e.Item.Tag IsNot Nothing Then
        strTag = e.Item.Tag.ToString
      Else
        strTag = e.Item.Caption.Trim
      End If

      Select Case strTag
        ' Zoom is capped at 20. At 19 the view is centred on the current marker and goes to 20; at
        ' 20 only the status message changes.
        Case "ZoomIn", "Zoom to this location"
          If GMap1.Zoom >= 20 Then
            MyAppContext.StatusBarText = "Maximum zoom level is reached"
          Else
            ' Centring on the current marker before changing zoom makes the zoom pivot on the last
            ' clicked point rather than on the current view centre.
            GMap1.Position = Me.UmdProject.CurrentMarker.Position
            GMap1.Zoom += 1
            SetMapStatus()
          End If

        Case "ZoomOut"
          ' The lower bound is the control's own MinZoom, not a fixed number.
          If GMap1.Zoom <= GMap1.MinZoom Then
            MyAppContext.StatusBarText = "Minimum zoom level is reached"
          Else
            GMap1.Position = Me.UmdProject.CurrentMarker.Position
            GMap1.Zoom -= 1
            SetMapStatus()
          End If

        Case "Measure"
          If Measure.IsActive Then
            Measure.Deactivate()
          Else
            Measure.Activate()
          End If

        Case "GoToHome"
          GMap1.Zoom = MyAppSettings.HomeZoom
          GMap1.Position = New GMap.NET.PointLatLng(MyAppSettings.HomeLat, MyAppSettings.HomeLng)
          SetMapStatus()

          '-------------------------------------------------------
          'Current Marker
        Case "Go!"
          ' Moves the view to the typed coordinates, then moves the current marker to the view's
          ' new centre. Non-numeric text throws inside ToolbarLocation.
          GMap1.Position = Me.ToolbarLocation
          UmdProject.CurrentMarker.Position = GMap1.Position

        Case "Add marker"
          ' AddMarker returns the marker it created, and its hint is shown straight away.
          ShowMarkerInfo(Me.UmdProject.AddMarker(UmdProject.CurrentMarker.Position), False, False)

        Case "Reload"
          ' The access mode belongs to the GMaps singleton and so is shared by every map. It is
          ' forced to ServerAndCache only for this reload so tiles can be fetched from the server,
          ' then set back to what it was.
          Dim PreviousMode As GMap.NET.AccessMode = GMaps.Instance.Mode
          GMaps.Instance.Mode = GMap.NET.AccessMode.ServerAndCache
          GMap1.ReloadMap()
          GMaps.Instance.Mode = PreviousMode
          SetMapStatus()

        Case "Location info"
          ' Clearing the tooltip sends ShowMarkerInfo into its lookup branch, which asks
          ' GetLocationInfo about the current position instead of reusing old text.
          UmdProject.CurrentMarker.ToolTipText = ""
          ShowMarkerInfo(Me.UmdProject.CurrentMarker, True, False)

          '-------------------------------------------------------
          'Area Selection

        Case "Set top left corner"
          ' The corner marker takes the current marker's position and its tooltip records that
          ' position. The rectangle is then rebuilt from both corners.
          UmdProject.TopLeftMarker.Position = UmdProject.CurrentMarker.Position
          UmdProject.TopLeftMarker.ToolTipText = "First corner of selected area for download" & vbTab & UmdProject.TopLeftMarker.Position.ToString
          ShowSelectedDownloadArea()

        Case "Set bottom right corner"
          UmdProject.BottomRightMarker.Position = UmdProject.CurrentMarker.Position
          UmdProject.BottomRightMarker.ToolTipText = "Second corner of selected area for download" & vbTab & UmdProject.BottomRightMarker.Position.ToString
          ShowSelectedDownloadArea()

          '-------------------------------------------------------
          'Route

        Case "Clear Route"
          UmdProject.ClearRoute()

        Case "Set route start"
          UmdProject.SetRouteStart(UmdProject.CurrentMarker.Position)

        Case "Add Point to Route"
          ' From a marker's context menu, the right-clicked marker is used. From the ribbon or the
          ' location menu, the current marker is used.
          If e.Link.IsLinkInMenu AndAlso m_markerRightClick IsNot Nothing Then
            If m_markerRightClick IsNot Nothing Then
              UmdProject.AddPointToRoute(m_markerRightClick.Position)
            End If
          Else
            UmdProject.AddPointToRoute(UmdProject.CurrentMarker.Position)
          End If

        Case "ZoomAndCenterArea"
          ' Fits the view to the selection overlay, chosen by its overlay id. The marker and route
          ' variants below skip empty overlays, but this one has no such guard.
          GMap1.ZoomAndCenterMarkers(UmdProject.Polygons.Id)
          SetMapStatus()

        Case "ZoomAndCenterMarkers"
          ' Without markers there is nothing to fit, so the view and status are left unchanged.
          If UmdProject.Markers.Markers.Count > 0 Then
            GMap1.ZoomAndCenterMarkers(UmdProject.Markers.Id)
            SetMapStatus()
          End If

        Case "ZoomAndCenterRoutes"
          If UmdProject.Routes.Routes.Count > 0 Then
            GMap1.ZoomAndCenterMarkers(UmdProject.Routes.Id)
            SetMapStatus()
          End If

          'Find
        Case "Find"
          FindLocation()

          '-------------------------------------------------------
          'Download Map
        Case "Download Selected Area"
          ' The dialog gets both corners, the current zoom as the starting level, the current
          ' provider, and the window title as the map description. Without both corners the user
          ' is warned instead.
          If UmdProject.IsDownloadAreaSelectd Then
            Dim dlg As New frmDownloadMap(Me.UmdProject)
            dlg.Owner = Me
            dlg.FirstCorner = UmdProject.TopLeftMarker.Position
            dlg.SecondCorner = UmdProject.BottomRightMarker.Position
            dlg.ZoomLevel = GMap1.Zoom
            dlg.MapProvider = GMap1.MapProvider
            dlg.MapDescription = Me.Text

            dlg.ShowDialog()
          Else
            Helpers.ShowWarning("Please select area to download. Add first and second corner of area to download.", "Ultimate Maps Downloader")
          End If

        Case "Clear Selected Area"
          ' After confirmation, clears the selection overlay's markers and rectangle and drops
          ' both corner references.
          If Helpers.ShowConfirm("Do you want to clear selected area?", "Ultimate Maps Downloader") Then
            UmdProject.Polygons.Markers.Clear()
            UmdProject.Polygons.Polygons.Clear()
            UmdProject.TopLeftMarker = Nothing
            UmdProject.BottomRightMarker = Nothing
          End If


        Case "Clear Markers"
          If Helpers.ShowConfirm("Do you want to remove all markers from the map?", "Ultimate Maps Downloader") Then
            ' The current marker lives in this same overlay, so it is added back at once;
            ' otherwise clearing would take it off the map as well.
            UmdProject.Markers.Markers.Clear()
            UmdProject.Markers.Markers.Add(UmdProject.CurrentMarker)
          End If

          '-------------------------------------------------------
          'Save
        Case "Save Curren Map Image"
          SaveCurrentImage()

        Case "Save Map Project"
          UmdProject.SaveProject()

          '-------------------------------------------------------
          'Save current location as home location
        Case "Set Current Lcation as Home"
          ' Stores the view centre, not the current marker, together with the zoom. GoToHome
          ' restores exactly these three values.
          If Helpers.ShowConfirm("Do you want to save current location as Home location?", "Ultimate Maps Downloader") Then
            MyAppSettings.HomeLat = GMap1.Position.Lat
            MyAppSettings.HomeLng = GMap1.Position.Lng
            MyAppSettings.HomeZoom = GMap1.Zoom
          End If

          'Foursquare
        Case "FSQR_GetNearbyLocations"
          ' With no route context there is one query around the current marker. With a route,
          ' points are sampled along it.
          If m_routeRightClick Is Nothing Then
            UmdProject.Foursquare_GetNearbyVenues(UmdProject.CurrentMarker.Position, "", 50)
          Else
            Dim step_i As Integer
            ' In VB "/" gives a Double, which the Integer assignment rounds half to even. With 100
            ' points the step is 10; with 15 points, 1.5 rounds to 2; with 4 points, 0.4 rounds to
            ' 0 and the step becomes 3.
            Dim RouteStep As Integer = m_routeRightClick.Points.Count / 10
            If RouteStep = 0 Then
              RouteStep = 3
            End If
            For step_i = 0 To m_routeRightClick.Points.Count - 1
              ' Samples the first point, every multiple of the step, and the last point. For 100
              ' points with step 10 that is indexes 0, 10 through 90, and 99: eleven queries. For
              ' 4 points with step 3 it is indexes 0 and 3.
              If (step_i = 0) OrElse (step_i Mod RouteStep = 0) OrElse (step_i = m_routeRightClick.Points.Count - 1) Then
                ' Each route sample passes 20 as the third argument, where the single query around
                ' the current marker passes 50.
                UmdProject.Foursquare_GetNearbyVenues(m_routeRightClick.Points(step_i), "", 20)
              End If
            Next
          End If

        Case "FSQR_GetNearbyTips"
          ' Same sampling as the venue search above, with 500 for the single query and 30 for each
          ' route sample.
          If m_routeRightClick Is Nothing Then
            UmdProject.Foursquare_GetNearbyTips(UmdProject.CurrentMarker.Position, 500)
          Else
            Dim step_i As Integer
            Dim RouteStep As Integer = m_routeRightClick.Points.Count / 10
            If RouteStep = 0 Then
              RouteStep = 3
            End If
            For step_i = 0 To m_routeRightClick.Points.Count - 1
              If (step_i = 0) OrElse (step_i Mod RouteStep = 0) OrElse (step_i = m_routeRightClick.Points.Count - 1) Then
                UmdProject.Foursquare_GetNearbyTips(m_routeRightClick.Points(step_i), 30)
              End If
            Next
          End If

        Case "Clear Foursquare Markers"
          If Helpers.ShowConfirm("Do you want to remove all Foursquare venues from the map?", "Ultimate Maps Downloader") Then
            ' Only the Foursquare overlay is emptied; user markers stay.
            UmdProject.FoursquareMarkers.Markers.Clear()
          End If

          'Edit Marker
        Case "Edit Marker"
          If m_markerRightClick IsNot Nothing Then
            ' Foursquare markers are refused with an error. Other markers are edited in place in
            ' frmMarkerDataEntry, and the map is redrawn only when the dialog returns OK.
            If TypeOf m_markerRightClick Is FoursquareMarker Then
              Helpers.ShowError("We are sorry but you can't edit Foursquare markers", "An error has occurred (Ultimate Maps Downloader)")
            Else
              Dim dlg As New frmMarkerDataEntry
              dlg.Marker = m_markerRightClick
              If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                GMap1.Invalidate()
              End If
            End If
          End If

          'Remove Marker
        Case "Remove Marker"
          If m_markerRightClick IsNot Nothing Then
            If Helpers.ShowConfirm("Are you sure you want to remove this marker?", "Ultimate Maps Downloader") Then
              ' The marker is removed from the overlay that matches its type, because Foursquare
              ' and user markers live in separate overlays.
              If TypeOf m_markerRightClick Is FoursquareMarker Then
                UmdProject.FoursquareMarkers.Markers.Remove(m_markerRightClick)
              Else
                UmdProject.Markers.Markers.Remove(m_markerRightClick)
              End If
            End If
          End If

          'Remove Route
        Case "Remove Route"
          If m_routeRightClick IsNot Nothing Then
            If Helpers.ShowConfirm("Are you sure you want to remove this route?", "Ultimate Maps Downloader") Then
              Dim MarkerFrom As GMapMarker = Nothing
              Dim MarkerTo As GMapMarker = Nothing
              ' Scans the routes overlay for pin markers at this route's ends. It takes the first
              ' end pin found at the route's To point and the first start pin found at its From
              ' point; any later pins at the same coordinates stay.
              For Each mk As GMapMarker In UmdProject.Routes.Markers
                If TypeOf mk Is PinMarker Then
                  If mk.Position = m_routeRightClick.To AndAlso _
                    DirectCast(mk, PinMarker).PinType = PinMarker.PinTypeEnum.PinRouteEnd Then
                    If MarkerFrom Is Nothing Then
                      MarkerFrom = mk
                    End If
                  ElseIf mk.Position = m_routeRightClick.From AndAlso _
                    DirectCast(mk, PinMarker).PinType = PinMarker.PinTypeEnum.PinRouteStart Then
                    If MarkerTo Is Nothing Then
                      MarkerTo = mk
                    End If
                  End If
                End If
              Next
              If MarkerFrom IsNot Nothing Then
                UmdProject.Routes.Markers.Remove(MarkerFrom)
              End If
              If MarkerTo IsNot Nothing Then
                UmdProject.Routes.Markers.Remove(MarkerTo)
              End If
              ' The pins are removed first, then the route itself.
              UmdProject.Routes.Routes.Remove(m_routeRightClick)
            End If
          End If

          'Always Show Marker Info
        Case "Always Show Marker Info"
          ' The toggle button has already changed state by the time this runs. OnMarkerClick set
          ' it to match the marker's tooltip mode when the menu opened, so this maps Down to
          ' Always and Up to Never.
          If m_markerRightClick IsNot Nothing Then
            If btnAlwaysShowMarkerInfo.Down Then
              m_markerRightClick.ToolTipMode = MarkerTooltipMode.Always
            Else
              m_markerRightClick.ToolTipMode = MarkerTooltipMode.Never
            End If
            GMap1.Invalidate()
          End If

        Case "Browse location"
          If m_markerRightClick IsNot Nothing Then
            If TypeOf m_markerRightClick Is FoursquareMarker Then
              Dim FsqrMarker As FoursquareMarker = DirectCast(m_markerRightClick, FoursquareMarker)
              ' Opens the venue's Foursquare page, built from the venue id, in the default
              ' browser.
              Process.Start("https://foursquare.com/v/" & FsqrMarker.Venue.id)
            ElseIf TypeOf m_markerRightClick Is UmdMarker Then
              Dim UmdMark As UmdMarker = DirectCast(m_markerRightClick, UmdMarker)
              Dim WebAddress As Uri = Nothing
              ' A user marker's URL is opened only if TryGetWebAddress accepts it as an http or
              ' https address; anything else produces a warning.
              If TryGetWebAddress(UmdMark.URL, WebAddress) Then
                Process.Start(WebAddress.AbsoluteUri)
              Else
                Helpers.ShowWarning("The marker URL is not a valid web address.", "Ultimate Maps Downloader")
              End If
            End If
          End If

        Case "Import from GPX file"
          ImportGPX()

        Case "Export to GPX file"
          ExportGPX()

        Case "Print"
          Print(True)

        Case "Copy to Clipboard"
          ' Copies an image of the map as currently rendered.
          Clipboard.SetImage(GMap1.ToImage)

        Case "Copy Location Info to Clipboard"
          ' With no right-clicked marker, fresh location info for the current marker is built and
          ' copied by ShowMarkerInfo. With one, its tooltip text and position are copied.
          If m_markerRightClick Is Nothing Then
            UmdProject.CurrentMarker.ToolTipText = ""
            ShowMarkerInfo(Me.UmdProject.CurrentMarker, True, True)
          Else
            Clipboard.SetText(m_markerRightClick.ToolTipText & vbCrLf & vbCrLf & "Position: " & m_markerRightClick.Position.ToString)
          End If

      End Select

      ' Cleared after every command, so the next ribbon click that does not come from a context
      ' menu acts on the current marker.
      m_routeRightClick = Nothing
      m_markerRightClick = Nothing

    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

#Region "Toolbar Events"

  ''' <summary>
  ''' The item tag is the numeric map type string written in LoadTolbarMenuLists. CInt turns it back
  ''' into the enum value, which is mapped to a provider. If that provider already has the same Id
  ''' nothing happens; otherwise the provider is switched and the map reloaded.
  ''' </summary>
  Private Sub galMapType_GalleryItemClick(sender As Object, e As DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs) Handles galMapTypes.GalleryItemClick
    If GMap1.MapProvider.Id = Helpers.UmdMapType2GmapMapProvider(CInt(e.Item.Tag)).Id Then
      Exit Sub
    End If
    GMap1.MapProvider = Helpers.UmdMapType2GmapMapProvider(CInt(e.Item.Tag))
    GMap1.ReloadMap()
    SetMapStatus()
  End Sub

  Private Sub lstZoomLevels_ListItemClick(sender As Object, e As DevExpress.XtraBars.ListItemClickEventArgs) Handles lstZoomLevels.ListItemClick
    ' Entries read "Zoom N", so stripping the prefix leaves N; for example "Zoom 12" becomes 12.
    Dim intNewZoomLevel As Integer = Integer.Parse(lstZoomLevels.Strings(e.Index).Replace("Zoom ", ""))
    If GMap1.Zoom = intNewZoomLevel Then
      Exit Sub
    End If
    GMap1.Zoom = intNewZoomLevel
    SetMapStatus()
  End Sub

#Region "POI & Foursquare"

  ''' <summary>
  ''' Shared by the POI and Foursquare galleries. The sender's GalleryDropDown tells them apart.
  ''' </summary>
  Private Sub galPOI_GalleryItemClick(sender As Object, e As DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs) Handles galPOI.GalleryItemClick, galFSquare.GalleryItemClick
    Try
      MyAppContext.StatusBarText = "Working..."
      If DirectCast(sender, InDropDownGallery).GalleryDropDown Is galPOI Then
        ' The new POI marker is placed at the current marker with a fresh GUID. Its category is
        ' the full "group#name" image key from the gallery item's tag.
        Dim NewMarker As New UmdMarker(UmdProject.CurrentMarker.Position)
        NewMarker.MarkerGUID = Guid.NewGuid
        NewMarker.Category = e.Item.Tag
        ' When the menu was opened from a Foursquare marker, the new user marker takes over that
        ' venue's name and tooltip text.
        If m_markerRightClick IsNot Nothing AndAlso TypeOf m_markerRightClick Is FoursquareMarker Then
          Dim FSqrMarker As FoursquareMarker = DirectCast(m_markerRightClick, FoursquareMarker)
          NewMarker.MarkerName = FSqrMarker.MarkerName
          NewMarker.ToolTipText = FSqrMarker.ToolTipText
        Else
          ' The name is the text after the first "#". A key without "#" gives IndexOf -1, so the
          ' whole key becomes the name.
          NewMarker.MarkerName = e.Item.Tag.Substring(e.Item.Tag.IndexOf("#") + 1)
          NewMarker.ToolTipText = NewMarker.MarkerName & " - " & UmdProject.GetLocationInfo(NewMarker.Position)
        End If
        ' The hint appears only on hover.
        NewMarker.ToolTipMode = MarkerTooltipMode.Never
        Dim dlg As New frmMarkerDataEntry
        dlg.Marker = NewMarker
        ' The marker is added only when the data-entry dialog returns OK; Cancel discards it.
        If dlg.ShowDialog = DialogResult.OK Then
          UmdProject.Markers.Markers.Add(NewMarker)
          ShowMarkerInfo(NewMarker, False, False)
        End If
        Exit Sub

      ElseIf DirectCast(sender, InDropDownGallery).GalleryDropDown Is galFSquare Then
        ' Here the item tag is a Foursquare category id, passed as the search filter. Routes are
        ' sampled as in the ribbon commands.
        If m_routeRightClick Is Nothing Then
          UmdProject.Foursquare_GetNearbyVenues(UmdProject.CurrentMarker.Position, e.Item.Tag, 50)
        Else
          Dim step_i As Integer
          Dim RouteStep As Integer = m_routeRightClick.Points.Count / 10
          If RouteStep = 0 Then
            RouteStep = 3
          End If
          For step_i = 0 To m_routeRightClick.Points.Count - 1
            If (step_i = 0) OrElse (step_i Mod RouteStep = 0) OrElse (step_i = m_routeRightClick.Points.Count - 1) Then
              UmdProject.Foursquare_GetNearbyVenues(m_routeRightClick.Points(step_i), e.Item.Tag, 20)
            End If
          Next
        End If
      End If

    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

#End Region

#End Region

#Region "Map Events"

  Private Sub GMap1_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GMap1.MouseCaptureChanged
    ' SelectedArea is filled by the control's own area selection. Its corners become the download
    ' corners, and it is reset to Empty so the next capture change does not apply it again.
    Dim area As RectLatLng = GMap1.SelectedArea
    If (Not area.IsEmpty) Then
      UmdProject.TopLeftMarker.Position = area.LocationTopLeft
      UmdProject.BottomRightMarker.Position = area.LocationRightBottom
      ShowSelectedDownloadArea()
      GMap1.SelectedArea = RectLatLng.Empty
    End If
  End Sub

  Private Sub GMap1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GMap1.MouseClick
    Try
      ' While measuring, clicks belong to the measure tool.
      If Measure.IsActive Then Exit Sub

      ' A right click on empty map clears any remembered marker or route, moves the current marker
      ' to the clicked point and opens the location menu there.
      If e.Button = Windows.Forms.MouseButtons.Right AndAlso Not GMap1.IsMouseOverMarker AndAlso Not GMap1.IsMouseOverRoute Then
        ' The location menu acts on this location, not on a marker or route whose menu was dismissed.
        m_markerRightClick = Nothing
        m_routeRightClick = Nothing
        UmdProject.CurrentMarker.Position = GMap1.FromLocalToLatLng(e.X, e.Y)
        popmenuLocation.ShowPopup(Windows.Forms.Cursor.Position)
      End If
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  Private Sub GMap1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap1.MouseDoubleClick
    Try
      ' A double click while measuring finishes the measurement; otherwise it behaves like a right
      ' click on empty map.
      If Measure.IsActive Then
        Measure.OnMouseUp(e.Location, True)
      Else
        m_markerRightClick = Nothing
        m_routeRightClick = Nothing
        UmdProject.CurrentMarker.Position = GMap1.FromLocalToLatLng(e.X, e.Y)
        popmenuLocation.ShowPopup(Windows.Forms.Cursor.Position)
      End If
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

#Region "Mouse"

  ''' <summary>
  ''' True while the left button is held on the map: set on left down, cleared on left up.
  ''' </summary>
  Private m_isMouseDown As Boolean = False
  ''' <summary>
  ''' Draggable UmdMarker under the cursor, set by GMap1_OnMarkerEnter. It is Nothing when the
  ''' cursor is over anything else.
  ''' </summary>
  Private m_DragMarker As GMapMarker = Nothing
  ''' <summary>
  ''' True from a left press that starts on the drag marker until mouse up. While it is set, marker
  ''' enter and leave events leave m_DragMarker alone.
  ''' </summary>
  Private m_isDrag As Boolean = False
  ''' <summary>
  ''' Set by that press and cleared by the first mouse move, so the first move still goes to the
  ''' current marker and only later moves drag the marker.
  ''' </summary>
  Private m_justClickedOnMarker As Boolean = False
  ''' <summary>
  ''' Set once the drag marker has actually moved, so GMap1_OnMarkerClick ignores the click that
  ''' ends the drag.
  ''' </summary>
  Private m_Dragged As Boolean = False

  ''' <summary>
  ''' Every press starts with cleared drag flags. A left press turns into a drag only if
  ''' OnMarkerEnter has already picked a drag marker.
  ''' </summary>
  Private Sub GMap1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap1.MouseDown
    Try
      m_isDrag = False
      m_justClickedOnMarker = False
      m_Dragged = False
      If e.Button = Windows.Forms.MouseButtons.Left Then
        m_isMouseDown = True
        If m_DragMarker IsNot Nothing Then
          m_isDrag = True
          m_justClickedOnMarker = True
        End If
        ' A left press always moves the current marker to the press point and shows its
        ' coordinates in the toolbar.
        UmdProject.CurrentMarker.Position = GMap1.FromLocalToLatLng(e.X, e.Y)
        Me.ToolbarLocation = UmdProject.CurrentMarker.Position
      End If
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  Private Sub GMap1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GMap1.MouseMove
    Try
      ' The status bar shows the cursor position on every move, even while measuring.
      MyAppForms.MainForm.Staus_SetMouseLocation(GMap1.FromLocalToLatLng(e.X, e.Y))

      If Measure.IsActive Then
        Measure.OnMouseMove(e.Location)
      Else
        If e.Button = Windows.Forms.MouseButtons.Left And m_isMouseDown Then
          Dim CurrentMarker As GMapMarker = UmdProject.CurrentMarker
          ' Example: a press on a draggable marker, then two moves. The first move still moves the
          ' current marker and clears m_justClickedOnMarker. The second and later moves switch the
          ' target to m_DragMarker and set m_Dragged.
          If m_DragMarker IsNot Nothing AndAlso Not m_justClickedOnMarker Then
            CurrentMarker = m_DragMarker
            m_Dragged = True
          End If
          m_justClickedOnMarker = False
          CurrentMarker.Position = GMap1.FromLocalToLatLng(e.X, e.Y)
          Me.ToolbarLocation = CurrentMarker.Position
        End If
      End If
    Catch ex As Exception
      ' Move events fire continuously, so errors here are reported only under a debugger rather
      ' than raising a dialog on every move.
      If System.Diagnostics.Debugger.IsAttached Then
        MyAppContext.HandleException(ex)
      End If
    End Try
  End Sub

  Private Sub GMap1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap1.MouseUp
    If Measure.IsActive Then
      ' When measuring, a right-button release is passed to the tool as its finishing signal.
      Measure.OnMouseUp(e.Location, (e.Button = Windows.Forms.MouseButtons.Right))
    Else
      ' Outside measuring, every release ends any drag. m_isMouseDown is cleared only for the left
      ' button, which is the only button that sets it.
      m_DragMarker = Nothing
      m_isDrag = False
      m_Dragged = False
      m_justClickedOnMarker = False
      If e.Button = Windows.Forms.MouseButtons.Left Then
        m_isMouseDown = False
      End If
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Keeps the status bar and zoom list in step with zoom changes made by the wheel or by the
  ''' control itself.
  ''' </summary>
  Private Sub GMap1_OnMapZoomChanged() Handles GMap1.OnMapZoomChanged
    Try
      SetMapStatus()
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Only the first tile of a burst starts the animation.
  ''' </summary>
  Private Sub GMap1_OnTileLoadStart() Handles GMap1.OnTileLoadStart
    If m_TilesDownloading = False Then
      m_TilesDownloading = True
      MyAppForms.MainForm.AnimationWorkingStoped = False
    End If
  End Sub

  ''' <summary>
  ''' The completion event stops the animation once and resets the flag for the next burst.
  ''' </summary>
  Private Sub GMap1_OnTileLoadComplete() Handles GMap1.OnTileLoadComplete
    If m_TilesDownloading = True Then
      m_TilesDownloading = False
      MyAppForms.MainForm.AnimationWorkingStoped = True
    End If
  End Sub

#Region "Markers"

  ''' <summary>
  ''' During a drag, hovering another marker must not change the drag target.
  ''' </summary>
  Private Sub GMap1_OnMarkerEnter(ByVal item As GMapMarker) Handles GMap1.OnMarkerEnter
    If m_isDrag Then Exit Sub

    ' Only a UmdMarker whose CanDragMarker is set becomes the drag target; any other marker clears
    ' it.
    If Not TypeOf item Is UmdMarker OrElse Not DirectCast(item, UmdMarker).CanDragMarker Then
      m_DragMarker = Nothing
    Else
      m_DragMarker = item
    End If
    ' ShowMarkerInfo skips the current marker and skips any marker while another hover hint is on
    ' screen.
    ShowMarkerInfo(item, False, False)
  End Sub

  ''' <summary>
  ''' During a drag the cursor can leave the marker's bounds before the marker follows it, so the
  ''' drag target is kept.
  ''' </summary>
  Private Sub GMap1_OnMarkerLeave(ByVal item As GMapMarker) Handles GMap1.OnMarkerLeave
    If Not m_isDrag Then
      m_DragMarker = Nothing
    End If
    HideLocationInfo()
  End Sub

  Private Sub GMap1_OnMarkerClick(ByVal item As GMapMarker, ByVal e As MouseEventArgs) Handles GMap1.OnMarkerClick
    Try
      ' The click that ends a real drag does not open menus or hints.
      If m_isDrag And m_Dragged Then Exit Sub

      ' A right click on a user or Foursquare marker remembers it, sets the always-show toggle to
      ' match its tooltip mode, and opens the marker menu. A left click only shows its hint.
      If TypeOf item Is UmdMarker Or TypeOf item Is FoursquareMarker Then
        If e.Button = Windows.Forms.MouseButtons.Right Then
          m_routeRightClick = Nothing
          m_markerRightClick = item
          If item.ToolTipMode = MarkerTooltipMode.Always Then
            btnAlwaysShowMarkerInfo.Down = True
          Else
            btnAlwaysShowMarkerInfo.Down = False
          End If
          m_markerRightClick = item

          If TypeOf item Is UmdMarker Then
            ' Browse is enabled for a user marker only when its URL is non-empty. For a Foursquare
            ' marker it is always enabled, because its page is built from the venue id.
            btnBrowseLocation.Enabled = Not (DirectCast(item, UmdMarker).URL = "")
            popMenuMarker.ShowPopup(Windows.Forms.Cursor.Position)
          Else
            btnBrowseLocation.Enabled = True
            popMenuMarker.ShowPopup(Windows.Forms.Cursor.Position)
          End If
        Else
          ShowMarkerInfo(item, False, False)
        End If
      ElseIf item Is UmdProject.CurrentMarker And e.Button = Windows.Forms.MouseButtons.Right Then
        m_markerRightClick = Nothing
        m_routeRightClick = Nothing
        UmdProject.CurrentMarker.Position = GMap1.FromLocalToLatLng(e.X, e.Y)
        popmenuLocation.ShowPopup(Windows.Forms.Cursor.Position)
      End If
    Catch ex As Exception
      MyAppContext.HandleException(ex)
    End Try
  End Sub

#End Region

#Region "Routes"

  Private Sub GMap1_OnRouteEnter(ByVal item As GMapRoute) Handles GMap1.OnRouteEnter
    ' Hovering highlights the three known route kinds in SkyBlue. Routes with other tags keep
    ' their colour.
    If item.Tag = "route" Then
      item.Stroke.Color = Color.SkyBlue
    ElseIf item.Tag = "gpxrte" Then
      item.Stroke.Color = Color.SkyBlue
    ElseIf item.Tag = "gpxtrk" Then
      item.Stroke.Color = Color.SkyBlue
    End If
    ShowRouteInfo(item)
  End Sub

  Private Sub GMap1_OnRouteLeave(ByVal item As GMapRoute) Handles GMap1.OnRouteLeave
    ' Restores each kind's normal colour when the cursor leaves: Navy for "route", DarkMagenta for
    ' "gpxrte", Blue for "gpxtrk".
    If item.Tag = "route" Then
      item.Stroke.Color = Color.Navy
    ElseIf item.Tag = "gpxrte" Then
      item.Stroke.Color = Color.DarkMagenta
    ElseIf item.Tag = "gpxtrk" Then
      item.Stroke.Color = Color.Blue
    End If
    HideLocationInfo()
  End Sub

  Private Sub GMap1_OnRouteClick(ByVal item As GMapRoute, ByVal e As MouseEventArgs) Handles GMap1.OnRouteClick
    ' Either mouse button opens the route menu and makes this route the context for its commands,
    ' clearing any marker context.
    If e.Button = Windows.Forms.MouseButtons.Right Or e.Button = Windows.Forms.MouseButtons.Left Then
      Try
        m_routeRightClick = item
        m_markerRightClick = Nothing
        popMenuRoute.ShowPopup(Windows.Forms.Cursor.Position)
      Catch ex As Exception
        MyAppContext.HandleException(ex)
      End Try
    End If
  End Sub

#End Region

  ''' <summary>
  ''' The measure overlay is painted over the map on each repaint, but only once the tool has been
  ''' created.
  ''' </summary>
  Private Sub GMap1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles GMap1.Paint
    If m_MapFunctionMeasure IsNot Nothing Then
      m_MapFunctionMeasure.Draw(e.Graphics)
    End If
  End Sub

#End Region

#End Region

#End Region

#Region "Methods"

  ''' <summary>
  ''' Passing True for CurrentMarker forces a hint even for the current marker and even while a
  ''' hover hint is showing. Such forced hints do not set m_ToolTipLastLocation, so hovering can
  ''' replace them. With bCopyToClipboard the same title and text are also copied.
  ''' </summary>
  Private Sub ShowMarkerInfo(ByVal marker As GMapMarker, Optional ByVal CurrentMarker As Boolean = False, Optional ByVal bCopyToClipboard As Boolean = False)
    If marker Is UmdProject.CurrentMarker And Not CurrentMarker Then
      Exit Sub
    End If
    If m_ToolTipLastLocation IsNot Nothing And Not CurrentMarker Then
      Exit Sub
    End If

    MyAppContext.StatusBarText = "Loading marker info..."
    Dim Args As ToolTipControllerShowEventArgs = ToolTipController1.CreateShowArgs
    Dim strTitle As String
    Dim strDescription As String
    If TypeOf marker Is UmdMarker Then
      With DirectCast(marker, UmdMarker)
        strTitle = .MarkerName
        strDescription = .MarkerDescription
        Args.ToolTipImage = .IconImage
      End With
    Else
      If TypeOf marker Is FoursquareMarker Then
        With DirectCast(marker, FoursquareMarker)
          strTitle = .MarkerName
          strDescription = .MarkerDescription
          Args.ToolTipImage = .IconImage
        End With
      Else
        ' A plain marker with no tooltip gets its text from GetLocationInfo. The text is split at
        ' the first CRLF: "Town" CRLF "Region" gives title "Town" and description "Region", since
        ' the +2 skips both characters. Without a CRLF the title is "Location" and the whole text
        ' is the description.
        If marker.ToolTipText = "" Then
          Dim strInfo As String = UmdProject.GetLocationInfo(marker.Position)
          If (strInfo.IndexOf(vbCrLf) >= 0) Then
            strTitle = strInfo.Substring(0, strInfo.IndexOf(vbCrLf))
            strDescription = strInfo.Substring(strInfo.IndexOf(vbCrLf) + 2)
          Else
            strTitle = "Location"
            strDescription = strInfo
          End If
          Args.IconType = ToolTipIconType.Information
        Else
          ' An existing tooltip is split the same way; without a CRLF the title is "Marker".
          If (marker.ToolTipText.IndexOf(vbCrLf) >= 0) Then
            With marker.ToolTipText
              strTitle = .Substring(0, .IndexOf(vbCrLf))
              strDescription = .Substring(.IndexOf(vbCrLf) + 2)
            End With
            Args.IconType = ToolTipIconType.Information
          Else
            strTitle = "Marker"
            strDescription = marker.ToolTipText
            Args.IconType = ToolTipIconType.Information
          End If
        End If
      End If
    End If

    ' Every hint ends with the marker's position, whichever branch built the text.
    strDescription = strDescription & vbCrLf & vbCrLf & "Position: " & marker.Position.ToString

    ' Only hover-style calls claim the hint slot, which blocks further hover hints until
    ' HideLocationInfo.
    If Not CurrentMarker Then
      m_ToolTipLastLocation = marker
    Else
      m_ToolTipLastLocation = Nothing
    End If

    ' The hint is anchored at the marker: its map position is converted to control pixels, then to
    ' screen coordinates, with the 64-bit GPoint values narrowed by CInt.
    Dim p As GPoint = Me.GMap1.FromLatLngToLocal(marker.Position)

    Args.Title = strTitle
    Args.ToolTip = strDescription
    If bCopyToClipboard Then
      Clipboard.SetText(strTitle & vbCrLf & strDescription)
    End If
    ToolTipController1.ShowHint(Args, Me.GMap1.PointToScreen(New Point(CInt(p.X), CInt(p.Y))))
  End Sub

  Private Sub HideLocationInfo()
    ToolTipController1.HideHint()
    m_ToolTipLastLocation = Nothing
  End Sub

  ''' <summary>
  ''' Returns True and sets result only for an absolute http or https address. Empty, null and
  ''' whitespace-only input returns False with result left as Nothing.
  ''' </summary>
  Private Shared Function TryGetWebAddress(ByVal address As String, ByRef result As Uri) As Boolean
    result = Nothing
    If String.IsNullOrWhiteSpace(address) Then Return False
    Dim candidate As Uri = Nothing
    ' Surrounding whitespace is trimmed before parsing.
    Dim text As String = address.Trim()
    If Not Uri.TryCreate(text, UriKind.Absolute, candidate) Then
      If Not Uri.TryCreate("http://" & text, UriKind.Absolute, candidate) Then Return False
    End If
    ' Addresses with other schemes, such as ftp or file, are refused even though they parse.
    If candidate.Scheme <> Uri.UriSchemeHttp AndAlso candidate.Scheme <> Uri.UriSchemeHttps Then Return False
    result = candidate
    Return True
  End Function

  ''' <summary>
  ''' Route hints show the distance in the title, the two end points in the body, and appear at the
  ''' cursor rather than at the route.
  ''' </summary>
  Private Sub ShowRouteInfo(ByVal route As MapRoute)
    Dim Args As ToolTipControllerShowEventArgs = ToolTipController1.CreateShowArgs
    Args.IconType = ToolTipIconType.Information
    ' The format gives up to two decimals and group separators; in an English culture 1234.567
    ' becomes "1,234.57" and 12 becomes "12".
    Dim strTitle As String = "Route length: " & route.Distance.ToString("#,##0.##") & " km"
    Dim strDescription As String
    strDescription = "From: " & route.From.ToString & vbCrLf
    strDescription = strDescription & "To: " & route.To.ToString & vbCrLf
    Args.Title = strTitle
    Args.ToolTip = strDescription
    Args.Title = strTitle
    Args.ToolTip = strDescription
    ToolTipController1.ShowHint(Args, Windows.Forms.Cursor.Position)
  End Sub

  ''' <summary>
  ''' Loads through UmdProject, then rebuilds the selection rectangle from the loaded corners and
  ''' refreshes the status.
  ''' </summary>
  Public Sub LoadProject(ByVal fname As String)
    UmdProject.LoadProject(fname)
    ShowSelectedDownloadArea()
    SetMapStatus()
    ' The window title is the file name after the last backslash or system separator. With
    ' neither, LastIndexOfAny returns -1 and the whole string is used. Print reuses this title as
    ' the document name.
    Text = fname.Substring(fname.LastIndexOfAny(New Char() {"\"c, IO.Path.DirectorySeparatorChar}) + 1)
  End Sub

  ''' <summary>
  ''' Empty keywords and failed geocoding each show a warning and leave the map and current marker
  ''' unchanged.
  ''' </summary>
  Private Sub FindLocation()
    Dim strKeyword As String = Convert.ToString(txtKeyWord.EditValue).Trim
    If strKeyword = "" Then
      Helpers.ShowWarning("Please enter keywords", "Ultimate Maps Downloader")
      Exit Sub
    End If
    ' On success SetPositionByKeywords has already moved the view, so the current marker follows
    ' the new centre.
    If GMap1.SetPositionByKeywords(strKeyword) <> GeoCoderStatusCode.G_GEO_SUCCESS Then
      Helpers.ShowWarning("We are sorry, but we can't find location for these keywords!", "Ultimate Maps Downloader")
      Exit Sub
    End If
    ' The tooltip is cleared so later info requests look up the new location.
    UmdProject.CurrentMarker.Position = GMap1.Position
    UmdProject.CurrentMarker.ToolTipText = ""

    ShowMarkerInfo(UmdProject.CurrentMarker, False, False)
    SetMapStatus()
  End Sub

  Private Sub SetMapStatus()
    ' Converts the active provider back to the application's map type enum, which drives the
    ' status bar, the provider glyph and the caption.
    Dim MapType As Enums.MapTypeFlag = Helpers.GmapMapProvider2UmdMapType(GMap1.MapProvider)
    MyAppForms.MainForm.Staus_SetMapServer(MapType)
    MyAppForms.MainForm.Staus_SetZoomLevel(CInt(GMap1.Zoom))

    lstZoomLevels.Caption = "Zoom " & GMap1.Zoom
    ' Zoom 12 selects index 11. This points at "Zoom 12" only while lstZoomLevels holds one entry
    ' per level, in order, starting at "Zoom 1".
    lstZoomLevels.ItemIndex = CInt(GMap1.Zoom - 1)
    ' Picks the provider-family icon. Types not listed in any case keep the previous glyph.
    Select Case MapType
      Case Enums.MapTypeFlag.GoogleHybrid, Enums.MapTypeFlag.GoogleMap, Enums.MapTypeFlag.GoogleSatellite, Enums.MapTypeFlag.GoogleTerrain
        btnMapType.Glyph = ImageList1.Images.Item(0)
      Case Enums.MapTypeFlag.YahooHybrid, Enums.MapTypeFlag.YahooMap, Enums.MapTypeFlag.YahooSatellite
        btnMapType.Glyph = ImageList1.Images.Item(1)
      Case Enums.MapTypeFlag.OpenStreetMap, Enums.MapTypeFlag.OpenCycleMap, Enums.MapTypeFlag.OpenCycleTransportMap, Enums.MapTypeFlag.OpenCycleLandscapeMap, _
            Enums.MapTypeFlag.OpenSeaMap, Enums.MapTypeFlag.Wikimapia
        btnMapType.Glyph = ImageList1.Images.Item(2)
      Case Enums.MapTypeFlag.BingHybrid, Enums.MapTypeFlag.BingMap, Enums.MapTypeFlag.BingSatellite, Enums.MapTypeFlag.BingLondon, Enums.MapTypeFlag.BingOrdnance
        btnMapType.Glyph = ImageList1.Images.Item(3)
      Case Enums.MapTypeFlag.ArcGIS_Map, Enums.MapTypeFlag.ArcGIS_Satellite, Enums.MapTypeFlag.ArcGIS_Terrain, Enums.MapTypeFlag.ArcGIS_Topo
        btnMapType.Glyph = ImageList1.Images.Item(4)
    End Select
    btnMapType.Caption = EnumDescriptionAttribute.GetEnumDescription(MapType)
  End Sub

  ''' <summary>
  ''' Does nothing until both corners are set. Earlier rectangles are removed so only one selection
  ''' is drawn.
  ''' </summary>
  Private Sub ShowSelectedDownloadArea()
    If UmdProject.IsDownloadAreaSelectd Then
      UmdProject.Polygons.Polygons.Clear()
      Dim points As List(Of PointLatLng) = New List(Of PointLatLng)
      ' Min and Max let the corners be set in either order. Corners (10, 20) and (5, 30) give p1
      ' (5, 20) and p2 (10, 30).
      Dim p1 As PointLatLng = New PointLatLng(Math.Min(UmdProject.TopLeftMarker.Position.Lat, UmdProject.BottomRightMarker.Position.Lat), Math.Min(UmdProject.TopLeftMarker.Position.Lng, UmdProject.BottomRightMarker.Position.Lng))
      Dim p2 As PointLatLng = New PointLatLng(Math.Max(UmdProject.TopLeftMarker.Position.Lat, UmdProject.BottomRightMarker.Position.Lat), Math.Max(UmdProject.TopLeftMarker.Position.Lng, UmdProject.BottomRightMarker.Position.Lng))
      ' The four points go round the rectangle: p1, then p2's latitude at p1's longitude, then p2,
      ' then p1's latitude at p2's longitude.
      points.Add(p1)
      points.Add(New PointLatLng(p2.Lat, p1.Lng))
      points.Add(p2)
      points.Add(New PointLatLng(p1.Lat, p2.Lng))
      Dim rec As GMapPolygon = New GMapPolygon(points, "Polygon map")
      UmdProject.Polygons.Polygons.Add(rec)
    End If
  End Sub

  ''' <summary>
  ''' A second filter choice saves JPEG; anything else saves PNG. The snapshot is disposed whether
  ''' the user saves or cancels, and a Nothing snapshot skips the dialog entirely.
  ''' </summary>
  Private Sub SaveCurrentImage()
    Using sv As New SaveFileDialog
      sv.Filter = "PNG (*.png)|*.png|Jpeg (*.jpg)|*.jpg"
      sv.FileName = "Map Image"
      Dim ima As Image = GMap1.ToImage()
      If ima IsNot Nothing Then
        Using (ima)
          If sv.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ima.Save(sv.FileName, If(sv.FilterIndex = 2, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png))
            MyAppContext.StatusBarText = "Saving: " & sv.FileName
            MessageBox.Show("Image saved! File name: " & sv.FileName, "Ultimate Maps Downloader", MessageBoxButtons.OK, MessageBoxIcon.Information)
          End If
        End Using
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Builds the provider gallery grouped by provider family and the zoom-level list. Both are
  ''' appended to, so this runs once per form.
  ''' </summary>
  Private Sub LoadTolbarMenuLists()
    Dim imgList As ImageList = ImageList1
    With galMapTypes.Gallery
      .Groups.Clear()
      .ImageSize = New Size(32, 32)
      .ShowItemText = True
      .ShowGroupCaption = True
      .CheckDrawMode = CheckDrawMode.ImageAndText
      .ItemCheckMode = ItemCheckMode.Multiple
      .SizeMode = DevExpress.XtraBars.Ribbon.GallerySizeMode.Vertical
      .ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.BottomCenter
      .ScrollMode = DevExpress.XtraBars.Ribbon.Gallery.GalleryScrollMode.Classic
      .Images = imgList
      Dim CurrentGroup As GalleryItemGroup = Nothing
      ' Holds the captions in the same order as Gallery.Groups, so a caption's index here is its
      ' group's index there. That holds only because Groups was cleared first.
      Dim strGroups As New List(Of String)
      For Each MapType As Integer In [Enum].GetValues(GetType(Enums.MapTypeFlag))
        If Me.IsDisposed OrElse Me.Disposing Then
          Exit Sub
        End If
        ' The description is looked up by parsing the value's enum name back into the enum.
        Dim ItemDesc As String = EnumDescriptionAttribute.GetEnumDescription([Enum].Parse(GetType(Enums.MapTypeFlag), [Enum].GetName(GetType(Enums.MapTypeFlag), MapType)))
        Dim eMapType As Enums.MapTypeFlag = CType(MapType, Enums.MapTypeFlag)
        Dim ItemGroup As String = "Other Maps"
        ' Types outside the listed families fall into "Other Maps" with image 2, the same icon
        ' SetMapStatus uses for the OpenStreetMap family.
        Dim intImageIndex As Integer = 2
        Select Case eMapType
          'Google Maps
          Case Enums.MapTypeFlag.GoogleHybrid, Enums.MapTypeFlag.GoogleMap, Enums.MapTypeFlag.GoogleMap, Enums.MapTypeFlag.GoogleSatellite, Enums.MapTypeFlag.GoogleTerrain
            ItemGroup = "Google Maps"
            intImageIndex = 0
            'Yahoo
          Case Enums.MapTypeFlag.YahooHybrid, Enums.MapTypeFlag.YahooMap, Enums.MapTypeFlag.YahooSatellite
            ItemGroup = "Yahoo Maps"
            intImageIndex = 1
            'Bing Maps
          Case Enums.MapTypeFlag.BingHybrid, Enums.MapTypeFlag.BingMap, Enums.MapTypeFlag.BingSatellite, Enums.MapTypeFlag.BingLondon, Enums.MapTypeFlag.BingOrdnance
            ItemGroup = "Microsoft Bing Maps"
            intImageIndex = 3
            'Arcgis
          Case Enums.MapTypeFlag.ArcGIS_Map, Enums.MapTypeFlag.ArcGIS_Terrain, Enums.MapTypeFlag.ArcGIS_Topo, Enums.MapTypeFlag.ArcGIS_Satellite
            ItemGroup = "ArcGIS Maps"
            intImageIndex = 4
        End Select
        ' The first item of a family creates its group; later items reuse it through the parallel
        ' caption list.
        If strGroups.IndexOf(ItemGroup) < 0 Then
          CurrentGroup = New GalleryItemGroup()
          CurrentGroup.Caption = ItemGroup
          .Groups.Add(CurrentGroup)
          strGroups.Add(ItemGroup)
        Else
          CurrentGroup = .Groups.Item(strGroups.IndexOf(ItemGroup))
        End If
        Dim itm As New GalleryItem()
        itm.Caption = EnumDescriptionAttribute.GetEnumDescription(eMapType).WordWrap(20)
        ' The "d" format stores the numeric value as text, which galMapType_GalleryItemClick
        ' converts back with CInt.
        itm.Tag = eMapType.ToString("d")
        itm.ImageIndex = intImageIndex
        CurrentGroup.Items.Add(itm)
      Next
    End With
    lstZoomLevels.ShowChecks = True
    For Each ZoomLevel As Integer In [Enum].GetValues(GetType(Enums.ZoomLevels))
      ' Each enum value is turned into a level number as log base 2 plus 1: a value of 1 gives
      ' "Zoom 1", and 2048 gives "Zoom 12".
      lstZoomLevels.Strings.Add("Zoom " & (CInt(Math.Log(ZoomLevel, 2)) + 1).ToString)
    Next
  End Sub

  ''' <summary>
  ''' Builds the POI gallery from the marker icon list. Each image key has the form "group#name",
  ''' which gives the group caption and the item caption.
  ''' </summary>
  Private Sub LoadToolbarPOIs()
    Dim Imgs As ImageList = UmdMarker.IconImages
    With galPOI.Gallery
      .BeginUpdate()
      .Groups.Clear()
      .ImageSize = New Size(48, 48)
      .ShowItemText = True
      .ShowGroupCaption = True
      .SizeMode = DevExpress.XtraBars.Ribbon.GallerySizeMode.Vertical
      .ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.BottomCenter
      .ScrollMode = DevExpress.XtraBars.Ribbon.Gallery.GalleryScrollMode.Classic
      .ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.BottomCenter
      ' Item ImageIndex values below point into this same list.
      .Images = Imgs
      Dim CurrentGroup As GalleryItemGroup = Nothing
      Dim CurrentGroupCaption As String = ""
      Dim strGroups As New List(Of String)
      For Each OneImageKey As String In Imgs.Images.Keys
        If Me.IsDisposed Then
          Exit Sub
        ElseIf Me.Disposing Then
          Exit Sub
        End If
        ' The group is the text before the first "#"; keys without "#" go to "Unknown".
        If OneImageKey.IndexOf("#") >= 0 Then
          CurrentGroupCaption = OneImageKey.Substring(0, OneImageKey.IndexOf("#"))
        Else
          CurrentGroupCaption = "Unknown"
        End If
        MyAppContext.StatusBarText = String.Format("Loading POI images '{0}'...", CurrentGroupCaption)
        If strGroups.IndexOf(CurrentGroupCaption) < 0 Then
          CurrentGroup = New GalleryItemGroup()
          CurrentGroup.Caption = CurrentGroupCaption
          .Groups.Add(CurrentGroup)
          strGroups.Add(CurrentGroupCaption)
        Else
          CurrentGroup = .Groups.Item(strGroups.IndexOf(CurrentGroupCaption))
        End If
        Dim itm As New GalleryItem()
        ' The caption is the text after "#", or the whole key when there is none, because IndexOf
        ' -1 plus 1 is 0.
        itm.Caption = OneImageKey.Substring(OneImageKey.IndexOf("#") + 1).WordWrap(12)
        ' The full key is kept as the tag, and galPOI_GalleryItemClick uses it as the marker
        ' category.
        itm.Tag = OneImageKey
        itm.ImageIndex = Imgs.Images.IndexOfKey(OneImageKey)
        CurrentGroup.Items.Add(itm)
      Next
      .EndUpdate()
    End With
  End Sub

  ''' <summary>
  ''' Recursive: each call adds one group captioned gName holding the items of cats, and each
  ''' category with subcategories triggers a further call captioned with that category's name.
  ''' Errors go to HandleDebugException instead of the user.
  ''' </summary>
  Private Sub LoadFoursquareCategories(gName As String, catId As String, cats As List(Of AlreLor.FoursquareNET.Schema.Category))
    Try
      MyAppContext.StatusBarText = String.Format("Loading Foursquare images for category '{0}'...", gName)
      With galFSquare.Gallery
        .BeginUpdate()

        .SizeMode = DevExpress.XtraBars.Ribbon.GallerySizeMode.Vertical
        .ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.BottomCenter
        .ScrollMode = DevExpress.XtraBars.Ribbon.Gallery.GalleryScrollMode.Classic
        Dim CurrentGroup As GalleryItemGroup = Nothing

        ' If an existing group already carries catId as its tag, the call returns without adding
        ' anything.
        For Each g As GalleryItemGroup In .Groups
          If Me.IsDisposed OrElse Me.Disposing Then Exit Sub
          If g.Tag = catId Then
            CurrentGroup = g
            Exit Sub
          End If
        Next
        If (CurrentGroup Is Nothing) Then
          CurrentGroup = New GalleryItemGroup()
          CurrentGroup.Caption = gName
          .Groups.Add(CurrentGroup)
        End If

        For Each fcat As AlreLor.FoursquareNET.Schema.Category In cats
          If Me.IsDisposed OrElse Me.Disposing Then Exit Sub
          ' The category's icon is registered before the item below looks it up by id.
          FoursquareMarker.AddCategoryIcon(fcat)
          Dim itm As New GalleryItem()
          itm.Caption = fcat.name.WordWrap(14)
          itm.Image = FoursquareMarker.IconImages.Images(fcat.id)
          itm.Tag = fcat.id
          CurrentGroup.Items.Add(itm)
          ' Subgroups are added depth first, so a category's own item comes before the group of
          ' its children.
          If Not fcat.categories Is Nothing AndAlso fcat.categories.Count > 0 Then
            LoadFoursquareCategories(fcat.name, fcat.id, fcat.categories)
          End If
        Next

        .EndUpdate()
      End With
    Catch ex As Exception
      MyAppContext.HandleDebugException(ex)
    End Try
  End Sub

#Region "GPX"

  ''' <summary>
  ''' The chosen file is handed to UmdProject.ImportGPX; cancelling does nothing.
  ''' </summary>
  Private Sub ImportGPX()
    Using opf As FileDialog = New OpenFileDialog()
      opf.CheckPathExists = True
      opf.CheckFileExists = False
      opf.AddExtension = True
      opf.DefaultExt = "gpx"
      opf.ValidateNames = True
      opf.Title = "Open GPX log"
      opf.Filter = "GPX files (*.gpx)|*.gpx"
      opf.FilterIndex = 1
      opf.RestoreDirectory = True
      If (opf.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
        MyAppContext.StatusBarText = "Working..."
        UmdProject.ImportGPX(opf.FileName)
      End If
    End Using
  End Sub

  ''' <summary>
  ''' The chosen path is handed to UmdProject.ExportGPX; cancelling does nothing.
  ''' </summary>
  Private Sub ExportGPX()
    Using sv As New SaveFileDialog()
      sv.CheckPathExists = True
      sv.CheckFileExists = False
      sv.AddExtension = True
      sv.DefaultExt = "gpx"
      sv.ValidateNames = True
      sv.Title = "Save as GPX log"
      sv.Filter = "GPX files (*.gpx)|*.gpx"
      sv.FilterIndex = 1
      sv.RestoreDirectory = True
      If (sv.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
        MyAppContext.StatusBarText = "Working..."
        UmdProject.ExportGPX(sv.FileName)
      End If
    End Using
  End Sub

#End Region

#Region "Print"

  ''' <summary>
  ''' True opens the preview dialog. False first asks for a file and then exports to the format
  ''' given by its extension.
  ''' </summary>
  Private Sub Print(ByVal bPrintPreview As Boolean)
    Dim bSaveAsFile As Boolean = False, FileName As String = ""
    If bPrintPreview = False Then
      Dim ResultFileExt As String = ""
      Dim ResultFileFilter As String = ""
      ResultFileExt = "*.pdf"
      ResultFileFilter = "Portable Document Format (*.pdf)|*.pdf|Excel 2007 files (*.xlsx)|*.xlsx|Excel files (*.xls)|*.xls|Word RTF file (*.rtf)|*.rtf|Html File (*.html)|*.html|MHT File (*.mht)|*.mht|Jpeg Image (*.jpg)|*.jpg|Text CSV File (*.csv)|*.csv|Text File (*.txt)|*.txt|All files (*.*)|*.*"
      Dim DlgSv As New SaveFileDialog()
      ' The default file name is the window title, with invalid file-name characters passed to
      ' ReplaceAll with a space.
      DlgSv.FileName = Me.Text.ReplaceAll(System.IO.Path.GetInvalidFileNameChars, " ")
      DlgSv.DefaultExt = ResultFileExt
      DlgSv.AddExtension = True
      DlgSv.Filter = ResultFileFilter
      If DlgSv.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
      FileName = DlgSv.FileName
      bSaveAsFile = True
    End If

    ' Holds the form's lock for the whole job, covering the shared m_PrintImage from disposal
    ' through rendering.
    SyncLock Me
      ' Create a PrintingSystem component.
      If m_PrintImage IsNot Nothing Then m_PrintImage.Dispose()
      m_PrintImage = Nothing
      Dim CurrentPrintingSystem As New DevExpress.XtraPrinting.PrintingSystem()
      CurrentPrintingSystem.Document.Name = Me.Text.ReplaceAll(System.IO.Path.GetInvalidFileNameChars, " ")
      CurrentPrintingSystem.ShowPrintStatusDialog = True
      ' Files exported from the preview window are opened once written.
      CurrentPrintingSystem.ExportOptions.PrintPreview.ActionAfterExport = DevExpress.XtraPrinting.ActionAfterExport.Open
      CurrentPrintingSystem.ExportOptions.Pdf.DocumentOptions.Title = CurrentPrintingSystem.Document.Name
      CurrentPrintingSystem.ExportOptions.Pdf.DocumentOptions.Author = "Ultimate Maps Downloader (www.vendor.example)"
      CurrentPrintingSystem.ExportOptions.Pdf.DocumentOptions.Application = "Ultimate Maps Downloader"
      CurrentPrintingSystem.ExportOptions.Csv.Encoding = System.Text.Encoding.UTF8
      CurrentPrintingSystem.ExportOptions.Image.Format = System.Drawing.Imaging.ImageFormat.Png
      ' Unregistered installs get a semi-transparent trial watermark drawn in front of the map.
      If MyAppSettings.IsRegisteredProduct = False Then
        CurrentPrintingSystem.Watermark.Text = "ULTIMATE MAPS DOWNLOADER - TRIAL"
        CurrentPrintingSystem.Watermark.TextTransparency = 160
        CurrentPrintingSystem.Watermark.ShowBehind = False
      End If
      ' Hides the graphic export and send commands while keeping the general Export command
      ' visible.
      If (CurrentPrintingSystem.GetCommandVisibility(PrintingSystemCommand.ExportGraphic) <> CommandVisibility.None) Then
        CurrentPrintingSystem.SetCommandVisibility(PrintingSystemCommand.ExportGraphic, CommandVisibility.None)
      End If
      If (CurrentPrintingSystem.GetCommandVisibility(PrintingSystemCommand.SendGraphic) <> CommandVisibility.None) Then
        CurrentPrintingSystem.SetCommandVisibility(PrintingSystemCommand.SendGraphic, CommandVisibility.None)
      End If
      CurrentPrintingSystem.SetCommandVisibility(PrintingSystemCommand.Export, CommandVisibility.All)

      ' Create a CompositeLink.
      Dim compositeLink As New DevExpress.XtraPrintingLinks.CompositeLink()
      compositeLink.Landscape = True
      CurrentPrintingSystem.Links.Add(compositeLink)
      ' Specify page header and footer.
      With compositeLink
        Dim FooterText0 As String = "Page [Page # of Pages #]"
        Dim FooterText1 As String = ""
        Dim FooterText2 As String = "[Date Printed] [Time Printed]"
        Dim FileTitle As String = CurrentPrintingSystem.ExportOptions.Pdf.DocumentOptions.Title
        ' Header: document title on the left and print date and time on the right. Footer: page
        ' numbering on the right.
        Dim ph As PageHeaderFooter = TryCast(.PageHeaderFooter, PageHeaderFooter)
        If ph IsNot Nothing Then
          ph.Header.Content.Clear()
          ph.Header.Content.AddRange(New String() {FileTitle, "", FooterText2})
          ph.Footer.Content.AddRange(New String() {FooterText1, "", FooterText0})
        End If
      End With
      ' The inner link's detail area is drawn by link_CreateDetailArea.
      Dim link As New DevExpress.XtraPrinting.Link(CurrentPrintingSystem)
      link.Landscape = True
      AddHandler link.CreateDetailArea, AddressOf link_CreateDetailArea
      compositeLink.Links.Add(link)

      ' The preview dialog is modal, so the link and printing system are disposed only after it
      ' closes.
      If (bPrintPreview = True) Then
        compositeLink.ShowPreviewDialog(Me)
      Else
        Try
          MyAppContext.StatusBarText = "Preparing document..."
          MyAppContext.StatusBarText = "Saving results file " & FileName
          ' The extension picks the export format. ".jpg" gives an image, and any other extension,
          ' including ".txt" or one typed under "All files", gives plain text.
          If (FileName.ToLower.EndsWith(".xlsx")) Then
            compositeLink.ExportToXlsx(FileName)
          ElseIf (FileName.ToLower.EndsWith(".xls")) Then
            compositeLink.ExportToXls(FileName)
          ElseIf (FileName.ToLower.EndsWith(".rtf")) Then
            compositeLink.ExportToRtf(FileName)
          ElseIf (FileName.ToLower.EndsWith(".html")) Then
            compositeLink.ExportToHtml(FileName)
          ElseIf (FileName.ToLower.EndsWith(".mht")) Then
            compositeLink.ExportToMht(FileName)
          ElseIf (FileName.ToLower.EndsWith(".pdf")) Then
            compositeLink.ExportToPdf(FileName)
          ElseIf (FileName.ToLower.EndsWith(".csv")) Then
            compositeLink.ExportToCsv(FileName)
          ElseIf (FileName.ToLower.EndsWith(".jpg")) Then
            compositeLink.ExportToImage(FileName)
          Else
            compositeLink.ExportToText(FileName)
          End If
        Finally
        End Try
      End If
      ' The link, the composite link and the printing system are disposed once the preview or
      ' export finishes; the map snapshot stays cached until the next job.
      compositeLink.Dispose()
      link.Dispose()
      CurrentPrintingSystem.Dispose()
    End SyncLock
  End Sub

  ''' <summary>
  ''' Fills the page's detail area with one image of the map.
  ''' </summary>
  Private Sub link_CreateDetailArea(ByVal sender As Object, ByVal e As CreateAreaEventArgs)
    ' The snapshot is taken once per job and reused if the area is built again.
    If m_PrintImage Is Nothing Then
      m_PrintImage = GMap1.ToImage
    End If
    Dim imageBrick As New DevExpress.XtraPrinting.ImageBrick()
    imageBrick.SizeMode = DevExpress.XtraPrinting.ImageSizeMode.ZoomImage
    imageBrick.BorderWidth = 0
    imageBrick.Image = m_PrintImage
    ' ZoomImage scales the snapshot to fit the whole printable client area.
    e.Graph.DrawBrick(imageBrick, New RectangleF(0, 0, e.Graph.ClientPageSize.Width, e.Graph.ClientPageSize.Height))
  End Sub

#End Region

#End Region

End Class
