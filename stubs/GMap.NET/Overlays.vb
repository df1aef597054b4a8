' Stand-in for GMap.NET (not served by NuGet): overlays and what they hold (markers, routes,
' polygons) and the marker tooltip, written from the map program's callers.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports GMap.NET.ObjectModel
Imports GMap.NET.WindowsForms.ToolTips

Namespace GMap.NET.ObjectModel

    ''' <summary>A list that tells its owner of items added and removed.</summary>
    Public Class OverlayCollection(Of T)
        Inherits Collection(Of T)

        Private ReadOnly m_Added As Action(Of T)
        Private ReadOnly m_Changed As Action

        Friend Sub New(added As Action(Of T), changed As Action)
            m_Added = added
            m_Changed = changed
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            m_Added(item)
            m_Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            m_Added(item)
            m_Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            m_Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            m_Changed()
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms

    Public Enum MarkerTooltipMode
        OnMouseOver
        Never
        Always
    End Enum

    ''' <summary>A layer of markers, routes and polygons on a map control.</summary>
    Public Class GMapOverlay
        Public Property Id As String
        Public Property IsVisible As Boolean = True
        Public ReadOnly Markers As OverlayCollection(Of GMapMarker)
        Public ReadOnly Routes As OverlayCollection(Of GMapRoute)
        Public ReadOnly Polygons As OverlayCollection(Of GMapPolygon)
        Private m_Control As GMapControl

        Public Sub New(id As String)
            Me.Id = id
            Markers = New OverlayCollection(Of GMapMarker)(Sub(m) m.Overlay = Me, AddressOf Invalidate)
            Routes = New OverlayCollection(Of GMapRoute)(Sub(r) r.Overlay = Me, AddressOf Invalidate)
            Polygons = New OverlayCollection(Of GMapPolygon)(Sub(p) p.Overlay = Me, AddressOf Invalidate)
        End Sub

        ''' <summary>The map control showing the overlay (set when added to its Overlays).</summary>
        Public Property Control As GMapControl
            Get
                Return m_Control
            End Get
            Set(value As GMapControl)
                m_Control = value
                Invalidate()
            End Set
        End Property

        Friend Sub Invalidate()
            If m_Control IsNot Nothing Then m_Control.Invalidate()
        End Sub
    End Class

    ''' <summary>A marker at a point. It covers the rectangle of Size at LocalPosition + Offset, where
    ''' LocalPosition is the control pixel of Position; a derived marker draws itself there in OnRender.</summary>
    Public Class GMapMarker
        Private m_Position As PointLatLng

        Public Property Overlay As GMapOverlay
        Public Property ToolTipText As String = ""
        Public Property ToolTipMode As MarkerTooltipMode = MarkerTooltipMode.OnMouseOver
        Public Property ToolTip As New GMapToolTip()
        Public Property Tag As Object
        Public Property IsVisible As Boolean = True
        Public Property IsHitTestVisible As Boolean = True
        Public Property Size As Size
        Public Property Offset As Point
        ''' <summary>True while the mouse is over the marker.</summary>
        Public Property IsMouseOver As Boolean

        Public Sub New(pos As PointLatLng)
            m_Position = pos
        End Sub

        Public Property Position As PointLatLng
            Get
                Return m_Position
            End Get
            Set(value As PointLatLng)
                m_Position = value
                If Overlay IsNot Nothing Then Overlay.Invalidate()
            End Set
        End Property

        ''' <summary>The pixel of Position on the overlay's control.</summary>
        Public ReadOnly Property LocalPosition As Point
            Get
                If Overlay Is Nothing OrElse Overlay.Control Is Nothing Then Return Point.Empty
                Dim p As GPoint = Overlay.Control.FromLatLngToLocal(m_Position)
                Return New Point(CInt(p.X), CInt(p.Y))
            End Get
        End Property

        ''' <summary>The rectangle the marker covers on the control.</summary>
        Public ReadOnly Property LocalArea As Rectangle
            Get
                Dim p As Point = LocalPosition
                Return New Rectangle(p.X + Offset.X, p.Y + Offset.Y, Size.Width, Size.Height)
            End Get
        End Property

        Public Overridable Sub OnRender(g As Graphics)
        End Sub
    End Class

    ''' <summary>A route drawn on the map.</summary>
    Public Class GMapRoute
        Inherits MapRoute

        Public Property Overlay As GMapOverlay
        Public Property Stroke As New Pen(Color.FromArgb(144, Color.MidnightBlue), 5) With {.LineJoin = LineJoin.Round, .StartCap = LineCap.Round, .EndCap = LineCap.Round}
        Public Property Tag As Object
        Public Property IsVisible As Boolean = True
        Public Property IsHitTestVisible As Boolean
        Public Property IsMouseOver As Boolean

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            MyBase.New(points, name)
        End Sub

        Public Overridable Sub OnRender(g As Graphics, localPoints As Point())
            If localPoints.Length > 1 Then g.DrawLines(Stroke, localPoints)
        End Sub
    End Class

    ''' <summary>A filled polygon drawn on the map.</summary>
    Public Class GMapPolygon
        Public Property Overlay As GMapOverlay
        Public ReadOnly Points As New List(Of PointLatLng)
        Public Property Name As String
        Public Property Stroke As New Pen(Color.FromArgb(155, Color.MidnightBlue), 3)
        Public Property Fill As Brush = New SolidBrush(Color.FromArgb(50, Color.AliceBlue))
        Public Property Tag As Object
        Public Property IsVisible As Boolean = True

        Public Sub New(points As IEnumerable(Of PointLatLng), name As String)
            Me.Points.AddRange(points)
            Me.Name = name
        End Sub

        Public Overridable Sub OnRender(g As Graphics, localPoints As Point())
            If localPoints.Length < 3 Then Return
            g.FillPolygon(Fill, localPoints)
            g.DrawPolygon(Stroke, localPoints)
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.Markers

    ''' <summary>A picture centred on its point, marking a spot: not hit-tested by default, so the
    ''' map pans and clicks as if it weren't there.</summary>
    Public Class GMapMarkerImage
        Inherits GMapMarker

        Public Property Image As Image

        Public Sub New(p As PointLatLng, image As Image)
            MyBase.New(p)
            Me.Image = image
            IsHitTestVisible = False
            Size = image.Size
            Offset = New Point(-image.Width \ 2, -image.Height \ 2)
        End Sub

        Public Overrides Sub OnRender(g As Graphics)
            g.DrawImage(Image, LocalArea)
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.ToolTips

    ''' <summary>Draws a marker's ToolTipText in a box beside it.</summary>
    Public Class GMapToolTip
        Public Property Font As New Font(FontFamily.GenericSansSerif, 8.5F)
        Public Property Foreground As Brush = Brushes.Navy
        Public Property Fill As Brush = New SolidBrush(Color.FromArgb(225, Color.White))
        Public Property Stroke As Pen = Pens.SteelBlue

        Public Overridable Sub OnRender(g As Graphics, marker As GMapMarker)
            If String.IsNullOrEmpty(marker.ToolTipText) Then Return
            Dim area As Rectangle = marker.LocalArea
            Dim size As SizeF = g.MeasureString(marker.ToolTipText, Font, 300)
            Dim box As New RectangleF(area.Right + 4, area.Top - size.Height - 4, size.Width + 8, size.Height + 6)
            g.FillRectangle(Fill, box)
            g.DrawRectangle(Stroke, box.X, box.Y, box.Width, box.Height)
            g.DrawLine(Stroke, area.Right - 2, area.Top + 2, box.Left, box.Bottom)
            g.DrawString(marker.ToolTipText, Font, Foreground, New RectangleF(box.X + 4, box.Y + 3, size.Width + 1, size.Height + 1))
        End Sub
    End Class

End Namespace
