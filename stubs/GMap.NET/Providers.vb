' Stand-in for GMap.NET (not served by NuGet): the map providers the map program names, written
' from its callers. Tiles, geocoding and routes come from stubs/Services at UMD_SERVICES_URL
' (default http://127.0.0.1:8787/), under /maps/.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Net
Imports GMap.NET.Internals
Imports GMap.NET.Projections

Namespace GMap.NET

    Public Interface RoutingProvider
        Function GetRoute(start As PointLatLng, [end] As PointLatLng, avoidHighways As Boolean, walkingMode As Boolean, zoom As Integer) As MapRoute
    End Interface

    ''' <summary>A path of points; its distance is measured along the points.</summary>
    Public Class MapRoute
        Public ReadOnly Points As New List(Of PointLatLng)
        Public Property Name As String

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            Me.Points.AddRange(points)
            Me.Name = name
        End Sub

        ''' <summary>Length in km.</summary>
        Public ReadOnly Property Distance As Double
            Get
                Dim d As Double = 0
                For i As Integer = 1 To Points.Count - 1
                    d += MercatorProjection.Instance.GetDistance(Points(i - 1), Points(i))
                Next
                Return d
            End Get
        End Property

        Public ReadOnly Property From As PointLatLng?
            Get
                If Points.Count = 0 Then Return Nothing
                Return Points(0)
            End Get
        End Property

        Public ReadOnly Property [To] As PointLatLng?
            Get
                If Points.Count = 0 Then Return Nothing
                Return Points(Points.Count - 1)
            End Get
        End Property
    End Class

End Namespace

Namespace GMap.NET.Internals

    ''' <summary>Talks to stubs/Services, the stand-in of the map servers.</summary>
    Public NotInheritable Class ServicesClient
        Private Shared ReadOnly m_Answers As New Dictionary(Of String, String)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property BaseUrl As String
            Get
                Dim url As String = Environment.GetEnvironmentVariable("UMD_SERVICES_URL")
                If String.IsNullOrEmpty(url) Then url = "http://127.0.0.1:8787/"
                Return If(url.EndsWith("/"), url, url & "/")
            End Get
        End Property

        ''' <summary>The full address of a /maps/ path, with the chosen language added.</summary>
        Public Shared Function MapsUrl(path As String) As String
            Dim lang As String = GetLanguageCode(MapProviders.GMapProvider.Language)
            Return BaseUrl & "maps/" & path & If(path.Contains("?"), "&", "?") & "hl=" & Uri.EscapeDataString(lang)
        End Function

        Public Shared Function GetLanguageCode(language As LanguageType) As String
            Dim field = GetType(LanguageType).GetField(language.ToString())
            Dim d = If(field Is Nothing, Nothing, CType(Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute))
            Return If(d Is Nothing, "en", d.Description)
        End Function

        Public Shared Function GetBytes(url As String) As Byte()
            Using client As New WebClient()
                client.Proxy = Nothing
                Return client.DownloadData(url)
            End Using
        End Function

        ''' <summary>The text answer of a /maps/ path, or Nothing when the server found nothing (404).
        ''' With useCache, answers are kept in memory and asked only once.</summary>
        Public Shared Function GetText(path As String, useCache As Boolean) As String
            Dim url As String = MapsUrl(path)
            SyncLock m_Answers
                If useCache AndAlso m_Answers.ContainsKey(url) Then Return m_Answers(url)
            End SyncLock
            Dim answer As String
            Try
                answer = System.Text.Encoding.UTF8.GetString(GetBytes(url))
            Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso
                    DirectCast(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
                answer = Nothing
            End Try
            If useCache Then
                SyncLock m_Answers
                    m_Answers(url) = answer
                End SyncLock
            End If
            Return answer
        End Function

        Public Shared Function Num(d As Double) As String
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function

        Public Shared Function ParsePoint(lat As String, lng As String) As PointLatLng
            Return New PointLatLng(Double.Parse(lat, CultureInfo.InvariantCulture), Double.Parse(lng, CultureInfo.InvariantCulture))
        End Function
    End Class

End Namespace

Namespace GMap.NET.MapProviders

    ''' <summary>A map server: its tiles, and the geocoding and routing it offers.</summary>
    Public MustInherit Class GMapProvider
        Implements RoutingProvider

        ''' <summary>The language sent with every request.</summary>
        Public Shared Property Language As LanguageType = LanguageType.English

        Public ReadOnly Property Name As String
        Public ReadOnly Property Id As Guid
        Public Property MinZoom As Integer = 1
        Public Property MaxZoom As Integer?
        Public Property IsInitialized As Boolean

        ''' <summary>The name is the class name less "Provider", as in GMapProviders.</summary>
        Protected Sub New()
            Name = Me.GetType().Name.Substring(0, Me.GetType().Name.Length - "Provider".Length)
            Using md5 = System.Security.Cryptography.MD5.Create()
                ' In this stub the Id is an MD5 hash of the name, so a provider keeps the same Id
                ' as long as its class name stays the same; GMap.NET providers each declare their
                ' own fixed Guid instead.
                Id = New Guid(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Name)))
            End Using
        End Sub

        Public Overridable ReadOnly Property Projection As PureProjection
            Get
                Return MercatorProjection.Instance
            End Get
        End Property

        ''' <summary>The layers drawn, one on another, for a tile of this map.</summary>
        Public Overridable ReadOnly Property Overlays As GMapProvider()
            Get
                Return New GMapProvider() {Me}
            End Get
        End Property

        ''' <summary>The index of the provider in GMapProviders.List.</summary>
        Public ReadOnly Property DbId As Integer
            Get
                ' In this stub DbId is the provider's position in GMapProviders.List, so
                ' reordering that list changes it, and a provider missing from the list gets -1.
                ' In GMap.NET, DbId is worked out once in the constructor from a hash of Id and
                ' does not depend on any list.
                Return GMapProviders.List.IndexOf(Me)
            End Get
        End Property

        Public Overridable Sub OnInitialized()
            IsInitialized = True
        End Sub

        ''' <summary>The PNG bytes of a tile, from the server.</summary>
        Public Overridable Function GetTileData(pos As GPoint, zoom As Integer) As Byte()
            Return ServicesClient.GetBytes(ServicesClient.MapsUrl(String.Format(CultureInfo.InvariantCulture, "tile/{0}/{1}/{2}/{3}.png", Name, zoom, pos.X, pos.Y)))
        End Function

        ''' <summary>The address of the place nearest to a point.</summary>
        Public Function GetPlacemark(location As PointLatLng, ByRef status As GeoCoderStatusCode) As Placemark
            Try
                Dim answer As String = ServicesClient.GetText("reverse?lat=" & ServicesClient.Num(location.Lat) & "&lng=" & ServicesClient.Num(location.Lng), GMaps.Instance.UsePlacemarkCache)
                If answer Is Nothing Then
                    status = GeoCoderStatusCode.G_GEO_UNKNOWN_ADDRESS
                    Return Nothing
                End If
                status = GeoCoderStatusCode.G_GEO_SUCCESS
                Return New Placemark(answer.Split(ControlChars.Tab)(2).Trim())
            Catch ex As Exception
                status = GeoCoderStatusCode.G_GEO_SERVER_ERROR
                Return Nothing
            End Try
        End Function

        ''' <summary>The point of a place name.</summary>
        Public Function GetPoint(keywords As String, ByRef status As GeoCoderStatusCode) As PointLatLng?
            Try
                Dim answer As String = ServicesClient.GetText("geocode?q=" & Uri.EscapeDataString(keywords), GMaps.Instance.UseGeocoderCache)
                If answer Is Nothing Then
                    status = GeoCoderStatusCode.G_GEO_UNKNOWN_ADDRESS
                    Return Nothing
                End If
                Dim f As String() = answer.Split(ControlChars.Tab)
                status = GeoCoderStatusCode.G_GEO_SUCCESS
                Return ServicesClient.ParsePoint(f(0), f(1))
            Catch ex As Exception
                status = GeoCoderStatusCode.G_GEO_SERVER_ERROR
                Return Nothing
            End Try
        End Function

        ''' <summary>A route between two points, or Nothing when there is none or the server fails.</summary>
        Public Function GetRoute(start As PointLatLng, [end] As PointLatLng, avoidHighways As Boolean, walkingMode As Boolean, zoom As Integer) As MapRoute Implements RoutingProvider.GetRoute
            Dim answer As String
            Try
                answer = ServicesClient.GetText(String.Format(CultureInfo.InvariantCulture, "route?from={0},{1}&to={2},{3}&avoidHighways={4}&walking={5}&zoom={6}",
                    ServicesClient.Num(start.Lat), ServicesClient.Num(start.Lng), ServicesClient.Num([end].Lat), ServicesClient.Num([end].Lng),
                    avoidHighways.ToString().ToLower(), walkingMode.ToString().ToLower(), zoom), GMaps.Instance.UseRouteCache)
            Catch ex As Exception
                Return Nothing
            End Try
            If answer Is Nothing Then Return Nothing
            ' First line: name <tab> length in km; then one "lat <tab> lng" a line.
            Dim lines As String() = answer.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim points As New List(Of PointLatLng)
            For i As Integer = 1 To lines.Length - 1
                Dim f As String() = lines(i).Trim().Split(ControlChars.Tab)
                points.Add(ServicesClient.ParsePoint(f(0), f(1)))
            Next
            If points.Count < 2 Then Return Nothing
            Return New MapRoute(points, lines(0).Split(ControlChars.Tab)(0).Trim())
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class GoogleMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleSatelliteMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleHybridMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleTerrainMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleChinaMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleChinaSatelliteMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleChinaHybridMapProvider : Inherits GMapProvider : End Class
    Public Class GoogleChinaTerrainMapProvider : Inherits GMapProvider : End Class
    Public Class OpenStreetMapProvider : Inherits GMapProvider : End Class
    Public Class OpenCycleMapProvider : Inherits GMapProvider : End Class
    Public Class OpenCycleTransportMapProvider : Inherits GMapProvider : End Class
    Public Class OpenCycleLandscapeMapProvider : Inherits GMapProvider : End Class
    Public Class OpenSeaMapHybridProvider : Inherits GMapProvider : End Class
    Public Class WikiMapiaMapProvider : Inherits GMapProvider : End Class
    Public Class BingMapProvider : Inherits GMapProvider : End Class
    Public Class BingSatelliteMapProvider : Inherits GMapProvider : End Class
    Public Class BingHybridMapProvider : Inherits GMapProvider : End Class
    Public Class BingLondonMapProvider : Inherits GMapProvider : End Class
    Public Class BingOrdnanceMapProvider : Inherits GMapProvider : End Class
    Public Class YahooMapProvider : Inherits GMapProvider : End Class
    Public Class YahooSatelliteMapProvider : Inherits GMapProvider : End Class
    Public Class YahooHybridMapProvider : Inherits GMapProvider : End Class
    Public Class ArcGIS_World_Street_MapProvider : Inherits GMapProvider : End Class
    Public Class ArcGIS_Imagery_World_2D_MapProvider : Inherits GMapProvider : End Class
    Public Class ArcGIS_World_Terrain_Base_MapProvider : Inherits GMapProvider : End Class
    Public Class ArcGIS_World_Topo_MapProvider : Inherits GMapProvider : End Class

    ''' <summary>One shared instance of each provider.</summary>
    Public NotInheritable Class GMapProviders
        Private Sub New()
        End Sub

        Public Shared ReadOnly GoogleMap As New GoogleMapProvider() With {.MaxZoom = 21}
        Public Shared ReadOnly GoogleSatelliteMap As New GoogleSatelliteMapProvider() With {.MaxZoom = 21}
        Public Shared ReadOnly GoogleHybridMap As New GoogleHybridMapProvider() With {.MaxZoom = 21}
        Public Shared ReadOnly GoogleTerrainMap As New GoogleTerrainMapProvider() With {.MaxZoom = 15}
        Public Shared ReadOnly GoogleChinaMap As New GoogleChinaMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly GoogleChinaSatelliteMap As New GoogleChinaSatelliteMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly GoogleChinaHybridMap As New GoogleChinaHybridMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly GoogleChinaTerrainMap As New GoogleChinaTerrainMapProvider() With {.MaxZoom = 15}
        Public Shared ReadOnly OpenStreetMap As New OpenStreetMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly OpenCycleMap As New OpenCycleMapProvider() With {.MaxZoom = 18}
        Public Shared ReadOnly OpenCycleTransportMap As New OpenCycleTransportMapProvider() With {.MaxZoom = 18}
        Public Shared ReadOnly OpenCycleLandscapeMap As New OpenCycleLandscapeMapProvider() With {.MaxZoom = 18}
        Public Shared ReadOnly OpenSeaMapHybrid As New OpenSeaMapHybridProvider() With {.MaxZoom = 18}
        Public Shared ReadOnly WikiMapiaMap As New WikiMapiaMapProvider() With {.MaxZoom = 22}
        Public Shared ReadOnly BingMap As New BingMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly BingSatelliteMap As New BingSatelliteMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly BingHybridMap As New BingHybridMapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly BingLondonMap As New BingLondonMapProvider() With {.MaxZoom = 17}
        Public Shared ReadOnly BingOrdnanceMap As New BingOrdnanceMapProvider() With {.MaxZoom = 17}
        Public Shared ReadOnly YahooMap As New YahooMapProvider() With {.MaxZoom = 17}
        Public Shared ReadOnly YahooSatelliteMap As New YahooSatelliteMapProvider() With {.MaxZoom = 17}
        Public Shared ReadOnly YahooHybridMap As New YahooHybridMapProvider() With {.MaxZoom = 17}
        Public Shared ReadOnly ArcGIS_World_Street_Map As New ArcGIS_World_Street_MapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly ArcGIS_Imagery_World_2D_Map As New ArcGIS_Imagery_World_2D_MapProvider() With {.MaxZoom = 19}
        Public Shared ReadOnly ArcGIS_World_Terrain_Base_Map As New ArcGIS_World_Terrain_Base_MapProvider() With {.MaxZoom = 13}
        Public Shared ReadOnly ArcGIS_World_Topo_Map As New ArcGIS_World_Topo_MapProvider() With {.MaxZoom = 19}

        Public Shared ReadOnly List As New List(Of GMapProvider) From {
            GoogleMap, GoogleSatelliteMap, GoogleHybridMap, GoogleTerrainMap, GoogleChinaMap, GoogleChinaSatelliteMap,
            GoogleChinaHybridMap, GoogleChinaTerrainMap, OpenStreetMap, OpenCycleMap, OpenCycleTransportMap,
            OpenCycleLandscapeMap, OpenSeaMapHybrid, WikiMapiaMap, BingMap, BingSatelliteMap, BingHybridMap, BingLondonMap,
            BingOrdnanceMap, YahooMap, YahooSatelliteMap, YahooHybridMap, ArcGIS_World_Street_Map,
            ArcGIS_Imagery_World_2D_Map, ArcGIS_World_Terrain_Base_Map, ArcGIS_World_Topo_Map}
    End Class

End Namespace
