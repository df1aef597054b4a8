' Stand-in for GMap.NET (not served by NuGet): the Windows Forms map control, written from the map
' program's callers. It draws the tiles of its provider (loaded in the background through
' GMaps.Instance), then the overlays' polygons, routes, markers and tooltips; it pans by dragging,
' zooms with the wheel, selects an area with Alt+drag and raises the marker and route events from
' its own hit tests.
Imports System.Collections.Concurrent
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Threading
Imports GMap.NET.MapProviders
Imports GMap.NET.ObjectModel

Namespace GMap.NET.WindowsForms

    Public Class GMapControl
        Inherits UserControl

        ''' <summary>
        ''' Polygons get no hit test in this stub and raise no events, unlike GMap.NET, which also
        ''' raises OnPolygonEnter, OnPolygonLeave and OnPolygonClick.
        ''' </summary>
        Public Event OnMapZoomChanged()
        Public Event OnTileLoadStart()
        Public Event OnTileLoadComplete()
        Public Event OnMarkerEnter(item As GMapMarker)
        Public Event OnMarkerLeave(item As GMapMarker)
        Public Event OnMarkerClick(item As GMapMarker, e As MouseEventArgs)
        Public Event OnRouteEnter(item As GMapRoute)
        Public Event OnRouteLeave(item As GMapRoute)
        Public Event OnRouteClick(item As GMapRoute, e As MouseEventArgs)

        ''' <summary>
        ''' This limit counts tiles, and reaching it drops every loaded tile at once (see
        ''' TileArrived), whereas GMap.NET sizes its memory cache in megabytes.
        ''' </summary>
        Private Const MaxMemoryTiles As Integer = 400
        Private m_Position As PointLatLng
        Private m_Zoom As Integer = 2
        Private m_Provider As GMapProvider = GMapProviders.OpenStreetMap
        Private m_ShowTileGridLines As Boolean
        Private m_NegativeMode As Boolean
        ' Loaded tiles (Nothing: none to be had) and tiles being loaded; touched on the UI thread only.
        Private ReadOnly m_Tiles As New Dictionary(Of String, Image)
        Private ReadOnly m_Pending As New HashSet(Of String)
        Private m_HoverMarker As GMapMarker
        Private m_HoverRoute As GMapRoute
        Private m_DragStart As Point?
        Private m_DragCenter As GPoint
        Private m_Dragged As Boolean
        Private m_SelectStart As Point?
        Private m_SelectEnd As Point

        Public ReadOnly Overlays As OverlayCollection(Of GMapOverlay)
        Public Property MinZoom As Integer = 1
        Public Property MaxZoom As Integer = 17
        Public Property DragButton As MouseButtons = MouseButtons.Right
        Public Property CanDragMap As Boolean = True
        Public Property MarkersEnabled As Boolean = True
        Public Property RoutesEnabled As Boolean = True
        Public Property PolygonsEnabled As Boolean = True
        ''' <summary>False: Alt + left drag selects SelectedArea.</summary>
        Public Property DisableAltForSelection As Boolean
        Public Property ShowCenter As Boolean
        Public Property MapScaleInfoEnabled As Boolean
        ''' <summary>The area last selected with Alt + drag; set when the mouse is released.</summary>
        Public Property SelectedArea As RectLatLng

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            BackColor = Color.FromArgb(236, 236, 236)
            Overlays = New OverlayCollection(Of GMapOverlay)(Sub(o) o.Control = Me, AddressOf Invalidate)
        End Sub

#Region "Properties"

        Public Property Position As PointLatLng
            Get
                Return m_Position
            End Get
            Set(value As PointLatLng)
                ' No event is raised here or when a drag pans the map, unlike GMap.NET, which
                ' raises OnPositionChanged.
                m_Position = value
                Invalidate()
            End Set
        End Property

        Public Property Zoom As Integer
            Get
                Return m_Zoom
            End Get
            Set(value As Integer)
                ' Zoom is whole levels only, clamped to MinZoom..MaxZoom, whereas GMap.NET's Zoom
                ' is a Double.
                value = Math.Max(MinZoom, Math.Min(MaxZoom, value))
                If value = m_Zoom Then Return
                m_Zoom = value
                Invalidate()
                RaiseEvent OnMapZoomChanged()
            End Set
        End Property

        Public Property MapProvider As GMapProvider
            Get
                Return m_Provider
            End Get
            Set(value As GMapProvider)
                ' Changing the provider raises no event, unlike GMap.NET, which raises
                ' OnMapTypeChanged.
                If Not value.IsInitialized Then value.OnInitialized()
                m_Provider = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The folder of the tile cache, shared by every map (GMaps.Instance.CacheLocation).</summary>
        Public Property CacheLocation As String
            Get
                Return GMaps.Instance.CacheLocation
            End Get
            Set(value As String)
                GMaps.Instance.CacheLocation = value
            End Set
        End Property

        Public Property ShowTileGridLines As Boolean
            Get
                Return m_ShowTileGridLines
            End Get
            Set(value As Boolean)
                m_ShowTileGridLines = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Tiles drawn in inverted colours.</summary>
        Public Property NegativeMode As Boolean
            Get
                Return m_NegativeMode
            End Get
            Set(value As Boolean)
                m_NegativeMode = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Manager As GMaps
            Get
                Return GMaps.Instance
            End Get
        End Property

        Public ReadOnly Property IsMouseOverMarker As Boolean
            Get
                Return m_HoverMarker IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsMouseOverRoute As Boolean
            Get
                Return m_HoverRoute IsNot Nothing
            End Get
        End Property

#End Region

#Region "Coordinates"

        Private ReadOnly Property Projection As PureProjection
            Get
                Return m_Provider.Projection
            End Get
        End Property

        Private Function CenterPixel() As GPoint
            Return Projection.FromLatLngToPixel(m_Position, m_Zoom)
        End Function

        Public Function FromLatLngToLocal(point As PointLatLng) As GPoint
            Dim c As GPoint = CenterPixel(), p As GPoint = Projection.FromLatLngToPixel(point, m_Zoom)
            Return New GPoint(p.X - c.X + Width \ 2, p.Y - c.Y + Height \ 2)
        End Function

        Public Function FromLocalToLatLng(x As Integer, y As Integer) As PointLatLng
            Dim c As GPoint = CenterPixel()
            Return Projection.FromPixelToLatLng(New GPoint(c.X + x - Width \ 2, c.Y + y - Height \ 2), m_Zoom)
        End Function

        Private Function ToLocal(points As List(Of PointLatLng)) As Point()
            Return points.Select(Function(p)
                                     Dim l As GPoint = FromLatLngToLocal(p)
                                     Return New Point(CInt(l.X), CInt(l.Y))
                                 End Function).ToArray()
        End Function

#End Region

#Region "Methods"

        ''' <summary>Forgets the loaded tiles and loads the visible ones again, as GMaps.Instance.Mode says now.</summary>
        Public Sub ReloadMap()
            ClearTiles()
            If IsHandleCreated Then
                For Each t As GPoint In VisibleTiles()
                    RequestTile(t, GMaps.Instance.Mode)
                Next
            End If
            Invalidate()
        End Sub

        ''' <summary>Shows every visible marker of an overlay (or of all, for Nothing).</summary>
        Public Function ZoomAndCenterMarkers(overlayId As String) As Boolean
            Return ZoomAndCenter((From o In Overlays Where overlayId Is Nothing OrElse o.Id = overlayId
                                  From m In o.Markers Where m.IsVisible Select m.Position).ToList())
        End Function

        ''' <summary>Shows every visible route of an overlay (or of all, for Nothing).</summary>
        Public Function ZoomAndCenterRoutes(overlayId As String) As Boolean
            Return ZoomAndCenter((From o In Overlays Where overlayId Is Nothing OrElse o.Id = overlayId
                                  From r In o.Routes Where r.IsVisible From p In r.Points Select p).ToList())
        End Function

        Private Function ZoomAndCenter(points As List(Of PointLatLng)) As Boolean
            If points.Count = 0 Then Return False
            Return SetZoomToFitRect(RectLatLng.FromLTRB(points.Min(Function(p) p.Lng), points.Max(Function(p) p.Lat),
                                                        points.Max(Function(p) p.Lng), points.Min(Function(p) p.Lat)))
        End Function

        ''' <summary>Centres the area and takes the largest zoom at which it fits.</summary>
        Public Function SetZoomToFitRect(rect As RectLatLng) As Boolean
            For z As Integer = MaxZoom To MinZoom Step -1
                Dim tl As GPoint = Projection.FromLatLngToPixel(rect.LocationTopLeft, z)
                Dim rb As GPoint = Projection.FromLatLngToPixel(rect.LocationRightBottom, z)
                If z = MinZoom OrElse (rb.X - tl.X <= Width - 40 AndAlso rb.Y - tl.Y <= Height - 40) Then
                    m_Position = Projection.FromPixelToLatLng(New GPoint((tl.X + rb.X) \ 2, (tl.Y + rb.Y) \ 2), z)
                    Invalidate()
                    Zoom = z
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Finds a place by name (geocoding) and moves the map there.</summary>
        Public Function SetPositionByKeywords(keys As String) As GeoCoderStatusCode
            Dim status As GeoCoderStatusCode = GeoCoderStatusCode.Unknow
            Dim p As PointLatLng? = m_Provider.GetPoint(keys, status)
            If p.HasValue AndAlso status = GeoCoderStatusCode.G_GEO_SUCCESS Then Position = p.Value
            Return status
        End Function

        ''' <summary>The map as it is drawn now.</summary>
        Public Function ToImage() As Image
            If Width <= 0 OrElse Height <= 0 Then Return Nothing
            Dim bmp As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                OnPaint(New PaintEventArgs(g, ClientRectangle))
            End Using
            Return bmp
        End Function

#End Region

#Region "Tiles"

        Private Function TileKey(provider As GMapProvider, zoom As Integer, tile As GPoint) As String
            Return provider.Name & "/" & zoom & "/" & tile.X & "/" & tile.Y
        End Function

        Private Function VisibleTiles() As List(Of GPoint)
            Dim c As GPoint = CenterPixel()
            Dim tl As GPoint = Projection.FromPixelToTileXY(New GPoint(c.X - Width \ 2, c.Y - Height \ 2))
            Dim rb As GPoint = Projection.FromPixelToTileXY(New GPoint(c.X - Width \ 2 + Width, c.Y - Height \ 2 + Height))
            Dim max As Long = Projection.GetTileMatrixMaxXY(m_Zoom).X
            Dim ret As New List(Of GPoint)
            For x As Long = Math.Max(0, tl.X) To Math.Min(max, rb.X)
                For y As Long = Math.Max(0, tl.Y) To Math.Min(max, rb.Y)
                    ret.Add(New GPoint(x, y))
                Next
            Next
            Return ret
        End Function

        Private Sub RequestTile(tile As GPoint, mode As AccessMode)
            Dim provider As GMapProvider = m_Provider, zoom As Integer = m_Zoom
            Dim key As String = TileKey(provider, zoom, tile)
            If Not m_Pending.Add(key) Then Return
            If m_Pending.Count = 1 Then RaiseEvent OnTileLoadStart()
            QueueLoad(Sub() LoadTile(provider, zoom, tile, key, mode))
        End Sub

        ' Tiles load on a few threads of their own, the newest request first: HTTP on many pool
        ' threads at once stalls for seconds under Mono.
        Private Shared ReadOnly s_Loads As New BlockingCollection(Of Action)(New ConcurrentStack(Of Action)())
        Private Shared s_Loaders As Integer

        Private Shared Sub QueueLoad(work As Action)
            If Interlocked.CompareExchange(s_Loaders, 4, 0) = 0 Then
                For i As Integer = 1 To 4
                    Dim t As New Thread(AddressOf LoaderLoop) With {.IsBackground = True, .Name = "GMap tile loader"}
                    t.Start()
                Next
            End If
            s_Loads.Add(work)
        End Sub

        Private Shared Sub LoaderLoop()
            For Each work As Action In s_Loads.GetConsumingEnumerable()
                Try
                    work()
                Catch ex As Exception
                    Trace.WriteLine("GMap tile loader: " & ex.Message)
                End Try
            Next
        End Sub

        ' Runs on a loader thread: the tile's layers, drawn one on another.
        Private Sub LoadTile(provider As GMapProvider, zoom As Integer, tile As GPoint, key As String, mode As AccessMode)
            Dim img As Bitmap = Nothing
            ' A tile of a zoom or a provider left meanwhile is not loaded.
            Dim wanted As Boolean = zoom = m_Zoom AndAlso provider Is m_Provider
            If wanted Then
                Try
                    For Each layer As GMapProvider In provider.Overlays
                        Dim ex As Exception = Nothing
                        Using part As WindowsFormsImage = GMaps.Instance.GetImageFrom(layer, tile, zoom, mode, ex)
                            If part Is Nothing Then Continue For
                            If img Is Nothing Then img = New Bitmap(part.Img.Width, part.Img.Height)
                            Using g As Graphics = Graphics.FromImage(img)
                                g.DrawImage(part.Img, 0, 0, img.Width, img.Height)
                            End Using
                        End Using
                    Next
                Catch ex As Exception
                    ' A tile that can't be drawn shows as none.
                    Trace.WriteLine("GMap tile " & key & ": " & ex.Message)
                End Try
            End If
            Try
                BeginInvoke(New Action(Sub() TileArrived(key, img, wanted)))
            Catch ex As Exception
                ' The control is gone.
                If img IsNot Nothing Then img.Dispose()
            End Try
        End Sub

        Private Sub TileArrived(key As String, img As Image, loaded As Boolean)
            m_Pending.Remove(key)
            If loaded Then
                If m_Tiles.Count >= MaxMemoryTiles Then ClearTiles()
                Dim old As Image = Nothing
                If m_Tiles.TryGetValue(key, old) AndAlso old IsNot Nothing Then old.Dispose()
                m_Tiles(key) = img
            End If
            If m_Pending.Count = 0 Then RaiseEvent OnTileLoadComplete()
            Invalidate()
        End Sub

        Private Sub ClearTiles()
            For Each img As Image In m_Tiles.Values
                If img IsNot Nothing Then img.Dispose()
            Next
            m_Tiles.Clear()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then ClearTiles()
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region "Drawing"

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            DrawTiles(g)
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each o As GMapOverlay In Overlays.Where(Function(x) x.IsVisible)
                If PolygonsEnabled Then
                    For Each p As GMapPolygon In o.Polygons.Where(Function(x) x.IsVisible)
                        p.OnRender(g, ToLocal(p.Points))
                    Next
                End If
                If RoutesEnabled Then
                    For Each r As GMapRoute In o.Routes.Where(Function(x) x.IsVisible)
                        r.OnRender(g, ToLocal(r.Points))
                    Next
                End If
                If MarkersEnabled Then
                    Dim view As Rectangle = Rectangle.Inflate(ClientRectangle, 100, 100)
                    For Each m As GMapMarker In o.Markers.Where(Function(x) x.IsVisible)
                        If view.IntersectsWith(m.LocalArea) Then m.OnRender(g)
                    Next
                End If
            Next
            If MarkersEnabled Then
                For Each o As GMapOverlay In Overlays.Where(Function(x) x.IsVisible)
                    For Each m As GMapMarker In o.Markers
                        If m.IsVisible AndAlso (m.ToolTipMode = MarkerTooltipMode.Always OrElse
                                (m.ToolTipMode = MarkerTooltipMode.OnMouseOver AndAlso m.IsMouseOver)) Then m.ToolTip.OnRender(g, m)
                    Next
                Next
            End If
            If m_SelectStart.HasValue Then
                Dim r As Rectangle = Rectangle.FromLTRB(Math.Min(m_SelectStart.Value.X, m_SelectEnd.X), Math.Min(m_SelectStart.Value.Y, m_SelectEnd.Y),
                                                        Math.Max(m_SelectStart.Value.X, m_SelectEnd.X), Math.Max(m_SelectStart.Value.Y, m_SelectEnd.Y))
                Using b As New SolidBrush(Color.FromArgb(40, Color.RoyalBlue)), p As New Pen(Color.RoyalBlue, 2)
                    g.FillRectangle(b, r)
                    g.DrawRectangle(p, r)
                End Using
            End If
            If ShowCenter Then
                g.DrawLine(Pens.Red, Width \ 2 - 8, Height \ 2, Width \ 2 + 8, Height \ 2)
                g.DrawLine(Pens.Red, Width \ 2, Height \ 2 - 8, Width \ 2, Height \ 2 + 8)
            End If
            If MapScaleInfoEnabled Then DrawScale(g)
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawTiles(g As Graphics)
            Dim c As GPoint = CenterPixel(), ts As Size = Projection.TileSize
            Dim left As Long = c.X - Width \ 2, top As Long = c.Y - Height \ 2
            Dim negative As ImageAttributes = Nothing
            If m_NegativeMode Then
                negative = New ImageAttributes()
                negative.SetColorMatrix(New ColorMatrix(New Single()() {
                    New Single() {-1, 0, 0, 0, 0}, New Single() {0, -1, 0, 0, 0}, New Single() {0, 0, -1, 0, 0},
                    New Single() {0, 0, 0, 1, 0}, New Single() {1, 1, 1, 0, 1}}))
            End If
            Using font As New Font(FontFamily.GenericSansSerif, 8)
                For Each t As GPoint In VisibleTiles()
                    Dim dest As New Rectangle(CInt(t.X * ts.Width - left), CInt(t.Y * ts.Height - top), ts.Width, ts.Height)
                    Dim img As Image = Nothing
                    If Not m_Tiles.TryGetValue(TileKey(m_Provider, m_Zoom, t), img) Then
                        RequestTile(t, GMaps.Instance.Mode)
                    ElseIf img Is Nothing Then
                        g.DrawString("no image", font, Brushes.Gray, dest.X + 4, dest.Y + dest.Height \ 2)
                    ElseIf negative IsNot Nothing Then
                        g.DrawImage(img, dest, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, negative)
                    Else
                        g.DrawImage(img, dest)
                    End If
                    If m_ShowTileGridLines Then
                        g.DrawRectangle(Pens.DimGray, dest)
                        g.DrawString(String.Format("{0}/{1}/{2}", m_Zoom, t.X, t.Y), font, Brushes.DimGray, dest.X + 2, dest.Y + 2)
                    End If
                Next
            End Using
            If negative IsNot Nothing Then negative.Dispose()
        End Sub

        ' A bar of a round length (1, 2 or 5 times a power of ten) at most 100 pixels long.
        Private Sub DrawScale(g As Graphics)
            Dim metersPerPixel As Double = Math.Cos(m_Position.Lat * Math.PI / 180) * 2 * Math.PI * 6378137 / Projection.MapSize(m_Zoom)
            If Not metersPerPixel > 0 Then Return ' a latitude beyond the poles has no scale
            Dim meters As Double = 10 ^ Math.Floor(Math.Log10(metersPerPixel * 100))
            If meters * 5 <= metersPerPixel * 100 Then
                meters *= 5
            ElseIf meters * 2 <= metersPerPixel * 100 Then
                meters *= 2
            End If
            Dim px As Integer = CInt(meters / metersPerPixel), y As Integer = Height - 12
            Dim text As String = If(meters >= 1000, (meters / 1000).ToString("0.###") & " km", meters.ToString("0.###") & " m")
            Using p As New Pen(Color.Black, 2), font As New Font(FontFamily.GenericSansSerif, 8)
                g.DrawLines(p, New Point() {New Point(10, y - 6), New Point(10, y), New Point(10 + px, y), New Point(10 + px, y - 6)})
                g.DrawString(text, font, Brushes.Black, 14, y - 18)
            End Using
        End Sub

#End Region

#Region "Mouse"

        Private Function MarkerAt(p As Point) As GMapMarker
            If Not MarkersEnabled Then Return Nothing
            For i As Integer = Overlays.Count - 1 To 0 Step -1
                If Not Overlays(i).IsVisible Then Continue For
                Dim markers As OverlayCollection(Of GMapMarker) = Overlays(i).Markers
                For j As Integer = markers.Count - 1 To 0 Step -1
                    Dim m As GMapMarker = markers(j)
                    If m.IsVisible AndAlso m.IsHitTestVisible AndAlso m.LocalArea.Contains(p) Then Return m
                Next
            Next
            Return Nothing
        End Function

        Private Function RouteAt(p As Point) As GMapRoute
            If Not RoutesEnabled Then Return Nothing
            For i As Integer = Overlays.Count - 1 To 0 Step -1
                If Not Overlays(i).IsVisible Then Continue For
                Dim routes As OverlayCollection(Of GMapRoute) = Overlays(i).Routes
                For j As Integer = routes.Count - 1 To 0 Step -1
                    Dim r As GMapRoute = routes(j)
                    If Not r.IsVisible OrElse Not r.IsHitTestVisible Then Continue For
                    Dim pts As Point() = ToLocal(r.Points), tolerance As Double = r.Stroke.Width / 2 + 3
                    For k As Integer = 1 To pts.Length - 1
                        If SegmentDistance(p, pts(k - 1), pts(k)) <= tolerance Then Return r
                    Next
                Next
            Next
            Return Nothing
        End Function

        Private Shared Function SegmentDistance(p As Point, a As Point, b As Point) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim t As Double = 0
            If dx <> 0 OrElse dy <> 0 Then t = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / (dx * dx + dy * dy)))
            Return Math.Sqrt((a.X + t * dx - p.X) ^ 2 + (a.Y + t * dy - p.Y) ^ 2)
        End Function

        ' Raises the enter/leave events when the marker or route under the mouse changes.
        Private Sub UpdateHover(p As Point?)
            Dim m As GMapMarker = If(p.HasValue, MarkerAt(p.Value), Nothing)
            Dim r As GMapRoute = If(p.HasValue AndAlso m Is Nothing, RouteAt(p.Value), Nothing)
            If m IsNot m_HoverMarker Then
                Dim old As GMapMarker = m_HoverMarker
                m_HoverMarker = m
                If old IsNot Nothing Then
                    old.IsMouseOver = False
                    RaiseEvent OnMarkerLeave(old)
                End If
                If m IsNot Nothing Then
                    m.IsMouseOver = True
                    RaiseEvent OnMarkerEnter(m)
                End If
                Invalidate()
            End If
            If r IsNot m_HoverRoute Then
                Dim old As GMapRoute = m_HoverRoute
                m_HoverRoute = r
                If old IsNot Nothing Then
                    old.IsMouseOver = False
                    RaiseEvent OnRouteLeave(old)
                End If
                If r IsNot Nothing Then
                    r.IsMouseOver = True
                    RaiseEvent OnRouteEnter(r)
                End If
                Invalidate()
            End If
            Cursor = If(m IsNot Nothing OrElse r IsNot Nothing, Cursors.Hand, Cursors.Default)
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            ' The wheel reaches the focused control only.
            Dim f As Form = FindForm()
            If Not Focused AndAlso f IsNot Nothing AndAlso f.ContainsFocus Then Focus()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If Not Focused Then Focus()
            m_Dragged = False
            ' When DisableAltForSelection is True, this stub makes no selection at all, whereas in
            ' GMap.NET it lets a plain left drag select without Alt.
            If e.Button = MouseButtons.Left AndAlso Not DisableAltForSelection AndAlso (ModifierKeys And Keys.Alt) = Keys.Alt Then
                m_SelectStart = e.Location
                m_SelectEnd = e.Location
            ElseIf e.Button = DragButton AndAlso CanDragMap AndAlso m_HoverMarker Is Nothing Then
                ' A press on a marker does not pan, so that the program can drag the marker.
                m_DragStart = e.Location
                m_DragCenter = CenterPixel()
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            ' Mono may still hand a closed map a mouse move that was queued before it closed.
            If IsDisposed OrElse Disposing Then Return
            If m_SelectStart.HasValue Then
                m_SelectEnd = e.Location
                Invalidate()
            ElseIf m_DragStart.HasValue Then
                Dim dx As Integer = e.X - m_DragStart.Value.X, dy As Integer = e.Y - m_DragStart.Value.Y
                If Math.Abs(dx) + Math.Abs(dy) > 2 Then m_Dragged = True
                If m_Dragged Then
                    Cursor = Cursors.SizeAll
                    Position = Projection.FromPixelToLatLng(New GPoint(m_DragCenter.X - dx, m_DragCenter.Y - dy), m_Zoom)
                End If
            Else
                UpdateHover(e.Location)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            Dim selected As Boolean = False
            If m_SelectStart.HasValue Then
                Dim a As Point = m_SelectStart.Value
                m_SelectStart = Nothing
                If a <> e.Location Then
                    Dim p1 As PointLatLng = FromLocalToLatLng(a.X, a.Y), p2 As PointLatLng = FromLocalToLatLng(e.X, e.Y)
                    ' SelectedArea is only stored, and no event is raised, unlike GMap.NET, which
                    ' raises OnSelectionChange with the new area.
                    SelectedArea = RectLatLng.FromLTRB(Math.Min(p1.Lng, p2.Lng), Math.Max(p1.Lat, p2.Lat), Math.Max(p1.Lng, p2.Lng), Math.Min(p1.Lat, p2.Lat))
                    selected = True
                    m_Dragged = True
                End If
                Invalidate()
            End If
            m_DragStart = Nothing
            If m_Dragged Then Cursor = Cursors.Default
            MyBase.OnMouseUp(e)
            ' The selection ends with the mouse capture, where the program reads SelectedArea.
            If selected Then OnMouseCaptureChanged(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            ' The click that ends a pan or a selection is no marker or route click.
            If Not m_Dragged Then
                If m_HoverMarker IsNot Nothing Then
                    RaiseEvent OnMarkerClick(m_HoverMarker, e)
                ElseIf m_HoverRoute IsNot Nothing Then
                    RaiseEvent OnRouteClick(m_HoverRoute, e)
                End If
            End If
            MyBase.OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Dim z As Integer = m_Zoom + Math.Sign(e.Delta)
            If e.Delta = 0 OrElse z < MinZoom OrElse z > MaxZoom Then Return
            ' The point under the mouse stays there.
            Dim p As GPoint = Projection.FromLatLngToPixel(FromLocalToLatLng(e.X, e.Y), z)
            m_Position = Projection.FromPixelToLatLng(New GPoint(p.X - (e.X - Width \ 2), p.Y - (e.Y - Height \ 2)), z)
            Zoom = z
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            If Not m_DragStart.HasValue Then UpdateHover(Nothing)
            MyBase.OnMouseLeave(e)
        End Sub

#End Region

    End Class

End Namespace
