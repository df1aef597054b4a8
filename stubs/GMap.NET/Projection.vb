' Stand-in for GMap.NET (not served by NuGet): the Web Mercator tile math behind the map, written
' from the map program's callers.

Namespace GMap.NET

    ''' <summary>Turns points into pixels and tiles of a zoom level and back.</summary>
    Public MustInherit Class PureProjection
        Public Const EarthRadiusKm As Double = 6371.0

        Public MustOverride ReadOnly Property TileSize As Size
        Public MustOverride Function FromLatLngToPixel(p As PointLatLng, zoom As Integer) As GPoint
        Public MustOverride Function FromPixelToLatLng(pixel As GPoint, zoom As Integer) As PointLatLng

        ''' <summary>The width (and height) of the whole map in pixels.</summary>
        Public Function MapSize(zoom As Integer) As Long
            Return CLng(TileSize.Width) << zoom
        End Function

        Public Function FromPixelToTileXY(pixel As GPoint) As GPoint
            Return New GPoint(CLng(Math.Floor(pixel.X / TileSize.Width)), CLng(Math.Floor(pixel.Y / TileSize.Height)))
        End Function

        Public Function FromTileXYToPixel(tile As GPoint) As GPoint
            Return New GPoint(tile.X * TileSize.Width, tile.Y * TileSize.Height)
        End Function

        ''' <summary>The largest tile number of a zoom level, on each axis.</summary>
        Public Function GetTileMatrixMaxXY(zoom As Integer) As GPoint
            Dim n As Long = (1L << zoom) - 1
            Return New GPoint(n, n)
        End Function

        ''' <summary>The tiles covering an area, padded by some tiles each side, column by column.</summary>
        Public Function GetAreaTileList(rect As RectLatLng, zoom As Integer, padding As Integer) As List(Of GPoint)
            Dim tl As GPoint = FromPixelToTileXY(FromLatLngToPixel(rect.LocationTopLeft, zoom))
            Dim rb As GPoint = FromPixelToTileXY(FromLatLngToPixel(rect.LocationRightBottom, zoom))
            Dim max As Long = GetTileMatrixMaxXY(zoom).X
            Dim ret As New List(Of GPoint)
            For x As Long = Math.Max(0, Math.Min(tl.X, rb.X) - padding) To Math.Min(max, Math.Max(tl.X, rb.X) + padding)
                For y As Long = Math.Max(0, Math.Min(tl.Y, rb.Y) - padding) To Math.Min(max, Math.Max(tl.Y, rb.Y) + padding)
                    ret.Add(New GPoint(x, y))
                Next
            Next
            Return ret
        End Function

        ''' <summary>Great-circle distance in km (haversine).</summary>
        Public Function GetDistance(p1 As PointLatLng, p2 As PointLatLng) As Double
            Dim lat1 As Double = p1.Lat * Math.PI / 180, lat2 As Double = p2.Lat * Math.PI / 180
            Dim dLat As Double = lat2 - lat1, dLng As Double = (p2.Lng - p1.Lng) * Math.PI / 180
            Dim a As Double = Math.Sin(dLat / 2) ^ 2 + Math.Cos(lat1) * Math.Cos(lat2) * Math.Sin(dLng / 2) ^ 2
            Return 2 * EarthRadiusKm * Math.Asin(Math.Min(1, Math.Sqrt(a)))
        End Function
    End Class

End Namespace

Namespace GMap.NET.Projections

    ''' <summary>Web Mercator with 256 pixel tiles, as the tile servers use.</summary>
    Public Class MercatorProjection
        Inherits PureProjection

        Public Shared ReadOnly Instance As New MercatorProjection()
        Public Const MaxLatitude As Double = 85.05112878

        Public Overrides ReadOnly Property TileSize As Size
            Get
                Return New Size(256, 256)
            End Get
        End Property

        Public Overrides Function FromLatLngToPixel(p As PointLatLng, zoom As Integer) As GPoint
            Dim lat As Double = Math.Max(-MaxLatitude, Math.Min(MaxLatitude, p.Lat))
            Dim sinLat As Double = Math.Sin(lat * Math.PI / 180)
            Dim x As Double = (p.Lng + 180) / 360
            Dim y As Double = 0.5 - Math.Log((1 + sinLat) / (1 - sinLat)) / (4 * Math.PI)
            Dim size As Long = MapSize(zoom)
            Return New GPoint(CLng(Math.Floor(x * size)), CLng(Math.Floor(y * size)))
        End Function

        Public Overrides Function FromPixelToLatLng(pixel As GPoint, zoom As Integer) As PointLatLng
            Dim size As Double = MapSize(zoom)
            Dim x As Double = Math.Max(0, Math.Min(size, pixel.X)) / size - 0.5
            Dim y As Double = 0.5 - Math.Max(0, Math.Min(size, pixel.Y)) / size
            Return New PointLatLng(90 - 360 * Math.Atan(Math.Exp(-y * 2 * Math.PI)) / Math.PI, 360 * x)
        End Function
    End Class

End Namespace
