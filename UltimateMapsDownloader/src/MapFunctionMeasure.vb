' Overlays an interactive distance and area measuring tool on a GMap control, with a
' frmMeasureDialog that shows the results and chooses the mode. The host forwards mouse moves,
' mouse releases and paint calls to it. Left clicks append geographic points to the current part,
' and a right click moves that part into the list of finished parts. Draw reprojects every stored
' point to screen pixels on each paint, so the overlay follows panning and zooming. Distance is
' kept in three pieces: finished parts, closed segments of the current part, and the live segment
' to the cursor. Deactivate puts the tool on standby, where input is ignored and the next Activate
' keeps the existing points instead of resetting them.
Imports System.Drawing.Drawing2D
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports UltimateMapsDownloader.FunctionEnum

Public Class MapFunctionMeasure
    ''' <summary>
    ''' Cleared when the dialog closes; while it is false, OnUnload leaves the stored points in
    ''' place.
    ''' </summary>
    Public Enabled As Boolean = True

    ''' <summary>
    ''' Set only from the dialog's mode; when true, parts are drawn as closed, filled figures.
    ''' </summary>
    Dim _areaMode As Boolean
    ''' <summary> Punkty kolejnych części. </summary>
    Dim _Coordinates As List(Of PointLatLng)
    ''' <summary> Mierzony bieżący obszar. </summary>
    Dim _currentArea As Double
    ''' <summary> Bieżący odcinek w mierzonej ścieżce [km]. </summary>
    Dim _currentDistance As Double
    Dim _firstPartIsCounterClockwise As Boolean
    ''' <summary> Dialog narzędzia pomiarowego. </summary>
    Dim _measureDialog As frmMeasureDialog
    ''' <summary> Ostatnie pobrane położenie kursora, astępnego linia jest rysowana od niego. </summary>
    Dim _mousePosition As Point
    ''' <summary> Długość poprzednich ukończonych odcinków. </summary>
    Dim _previousDistance As Double
    ''' <summary> Poprzednie części polilinii. </summary>
    Dim _previousParts As List(Of List(Of PointLatLng))
    ''' <summary>
    ''' Converts between pixels and lat/lng through its projection, and its Invalidate requests the
    ''' repaints that redraw the overlay.
    ''' </summary>
    Dim _map As GMapControl
    ''' <summary>
    ''' True between Deactivate and the next Activate; while it is set, mouse input is ignored, the
    ''' cursor preview is not drawn and Activate keeps the stored points.
    ''' </summary>
    Dim _standBy As Boolean

    Public Sub New(map As GMapControl)
        _map = map
        ' _Coordinates stays Nothing here; Activate or the first left click creates it.
        Configure()
    End Sub

    Private Sub Configure()
        _previousParts = New List(Of List(Of PointLatLng))
        _measureDialog = New frmMeasureDialog
        HandleMeasureDialogEvents()

        ' Repaints when the pointer leaves the map so that Draw, which tests the cursor position,
        ' drops the red cursor lines.
        If _map IsNot Nothing Then
            AddHandler _map.MouseLeave, AddressOf map_MouseLeave
        End If
    End Sub

    Private Sub map_MouseLeave(sender As Object, e As EventArgs)
        _map.Invalidate()
    End Sub

    Private Sub HandleMeasureDialogEvents()
        AddHandler _measureDialog.MeasureModeChanged, AddressOf MeasureDialogMeasureModeChanged
        AddHandler _measureDialog.FormClosing, AddressOf DialogFormClosing
        AddHandler _measureDialog.MeasurementsCleared, AddressOf MeasureDialog_MeasurementsCleared
    End Sub

    ''' <summary>
    ''' Resets every part and total, both here and in the dialog; the mode change handler reuses it.
    ''' </summary>
    Private Sub MeasureDialog_MeasurementsCleared(sender As Object, e As EventArgs)
        _previousParts.Clear()

        If _Coordinates IsNot Nothing Then
            _Coordinates.Clear()
        End If

        _previousDistance = 0
        _currentDistance = 0
        _currentArea = 0
        _map.Invalidate()

        _map.Invalidate()
        _measureDialog.Distance = 0
        _measureDialog.TotalDistance = 0
        _measureDialog.CurrentArea = 0
    End Sub

#Region "Public properties"
    Public ReadOnly Property IsActive As Boolean
        Get
            ' The tool counts as active only while its dialog is shown, and Draw paints nothing
            ' otherwise.
            If _measureDialog IsNot Nothing AndAlso _measureDialog.Visible Then Return True
            Return False
        End Get
    End Property

    Public Sub Activate()
        ' Closing a modeless form disposes it, so a closed dialog is replaced by a new one and its
        ' events are wired again.
        If _measureDialog Is Nothing OrElse _measureDialog.IsDisposed Then
            _measureDialog = New frmMeasureDialog
            HandleMeasureDialogEvents()
        End If

        _measureDialog.Show()

        ' Fresh lists are created only on a first activation; coming back from standby keeps the
        ' earlier measurement.
        If Not _standBy Then
            _previousParts = New List(Of List(Of PointLatLng))
            _Coordinates = New List(Of PointLatLng)
            _previousDistance = 0
            _currentDistance = 0
        End If

        _standBy = False
    End Sub

#End Region

#Region "Public methods "

    Public Sub Deactivate()
        If _standBy Then Return

        If _measureDialog.Visible Then
            ' Closing raises FormClosing, so DialogFormClosing also sets Enabled to False.
            _measureDialog.Close()
        End If

        _standBy = True
        _map.Invalidate()
    End Sub

#End Region

    Public Sub Draw(g As Graphics)
        If Not IsActive Then Return

        ' Control.MousePosition is in screen coordinates, so it is converted to map client
        ' coordinates before the bounds test.
        Dim isInMap As Boolean = _map.ClientRectangle.Contains(_map.PointToClient(Control.MousePosition))
        Dim pen As New Pen(Brushes.Blue, 2)
        Dim penRed As New Pen(Brushes.Red, 3)
        Dim brush As New SolidBrush(Color.Red)
        Dim polygonPoints As New List(Of Point)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Translucent blue with alpha 60 of 255, used for area fills.
        Dim b As Brush = New SolidBrush(Color.FromArgb(60, 0, 0, 255))

        If _previousParts IsNot Nothing AndAlso _previousParts.Count > 0 Then
            ' All finished parts go into one path so they are outlined and filled in a single
            ' call.
            Dim areaPath As New GraphicsPath
            ' Winding fill makes overlapping parts paint as one covered region instead of
            ' cancelling out where they overlap.
            areaPath.FillMode = FillMode.Winding
            Dim previousPoints As List(Of Point) = New List(Of Point)

            ' rysowanie wcześniej ukończonych części polilinii
            For Each part As List(Of PointLatLng) In _previousParts
                Dim polyPoints As New List(Of Point)

                For Each c As PointLatLng In part
                    Dim pt As GPoint = _map.FromLatLngToLocal(c)
                    polyPoints.Add(New Point(CInt(pt.X), CInt(pt.Y)))
                Next

                areaPath.AddLines(polyPoints.ToArray)
                previousPoints.AddRange(polyPoints)

                If _areaMode Then
                    areaPath.CloseFigure()
                End If

                ' StartFigure keeps the next part from being joined to this one by a connecting
                ' line.
                areaPath.StartFigure()
            Next

            If _areaMode AndAlso _Coordinates IsNot Nothing Then
                Dim finalPoints As List(Of Point) = New List(Of Point)

                ' While active, three points are enough, since the cursor is appended as a further
                ' vertex; on standby, where the cursor is left out, four are needed. For example,
                ' three clicked points show as a closed figure while measuring but not after
                ' Deactivate.
                If (Not _standBy AndAlso _Coordinates.Count > 2) OrElse _Coordinates.Count > 3 Then
                    For Each c As PointLatLng In _Coordinates
                        Dim pt As GPoint = _map.FromLatLngToLocal(c)
                        finalPoints.Add(New Point(CInt(pt.X), CInt(pt.Y)))
                    Next

                    If Not _standBy AndAlso isInMap Then
                        finalPoints.Add(_mousePosition)
                    End If

                    areaPath.AddLines(finalPoints.ToArray)
                    areaPath.CloseFigure()
                End If
            End If

            ' The path is drawn only when the finished parts hold at least two pixels in total;
            ' the current part, if added above, is outlined and filled with them.
            If previousPoints.Count > 1 Then
                g.DrawPath(pen, areaPath)

                If _areaMode = True Then g.FillPath(b, areaPath)
            End If

            For Each p As Point In previousPoints
                ' Draws a 4x4 pixel square centred on each vertex.
                g.FillRectangle(brush, New Rectangle(p.X - 2, p.Y - 2, 4, 4))
            Next
            areaPath.Dispose()
        End If

        If _Coordinates IsNot Nothing Then
            For Each c As PointLatLng In _Coordinates
                Dim pt As GPoint = _map.FromLatLngToLocal(c)
                polygonPoints.Add(New Point(CInt(pt.X), CInt(pt.Y)))
            Next

            If polygonPoints.Count > 1 Then
                g.DrawLines(pen, polygonPoints.ToArray)

                For Each p As Point In polygonPoints
                    g.FillRectangle(brush, New Rectangle(p.X - 2, p.Y - 2, 4, 4))
                Next
            End If

            ' A red line runs from the last vertex to the cursor, and in area mode a second one
            ' runs from the first vertex to preview the closing edge.
            If polygonPoints.Count > 0 AndAlso Not _standBy Then
                If isInMap Then
                    g.DrawLine(penRed, polygonPoints(polygonPoints.Count - 1), _mousePosition)

                    If _areaMode AndAlso polygonPoints.Count > 1 Then
                        g.DrawLine(penRed, polygonPoints(0), _mousePosition)
                    End If
                End If
            End If

            If polygonPoints.Count > 1 AndAlso _areaMode Then
                ' The current part is filled on its own only when no finished parts exist;
                ' otherwise it was already added to areaPath above.
                If _previousParts Is Nothing OrElse _previousParts.Count = 0 Then
                    If isInMap AndAlso Not _standBy Then
                        ' The cursor becomes a provisional vertex so the fill follows the pointer.
                        polygonPoints.Add(_mousePosition)
                    End If

                    If polygonPoints.Count > 2 Then
                        g.FillPolygon(b, polygonPoints.ToArray)
                    End If
                End If
            End If
        End If

        pen.Dispose()
        penRed.Dispose()
        brush.Dispose()
        b.Dispose()
    End Sub

    Private Function GetDist(c1 As PointLatLng) As Double
        ' Measures from c1 to the last stored point, so _Coordinates must not be empty; the result
        ' is also pushed to the dialog as the live segment length.
        Dim c2 As PointLatLng = _Coordinates(_Coordinates.Count - 1)
        ' The projection's distance is scaled by 1000.
        Dim d As Double = _map.MapProvider.Projection.GetDistance(c1, c2) * 1000

        _measureDialog.Distance = d

        Return d
    End Function

    Private Function GetArea(tempPolygon As List(Of PointLatLng)) As Double
        Return 0
    End Function

    Public Sub OnMouseMove(location As Point)
        If _standBy Then Return

        If _Coordinates IsNot Nothing Then
            If _Coordinates.Count = 0 Then
                Return
            End If

            Dim lastMouseLocation As PointLatLng = _map.FromLocalToLatLng(location.X, location.Y)
            Dim currentDistance As Double = GetDist(lastMouseLocation)
            ' For example, 1000 from finished parts, 200 from closed segments of this part and 50
            ' to the cursor give a shown total of 1250.
            _measureDialog.TotalDistance = _previousDistance + _currentDistance + currentDistance
            _measureDialog.CurrentArea = GetArea(_Coordinates)

            If _Coordinates.Count > 0 Then
                Dim lastPoints As New List(Of Point)

                For Each p As PointLatLng In _Coordinates
                    Dim pt As GPoint = _map.FromLatLngToLocal(p)
                    lastPoints.Add(New Point(CInt(pt.X), CInt(pt.Y)))
                Next

                ' Only the area swept by the red line is repainted: the box from the last vertex
                ' to the old cursor (the stale line) joined with the box to the new cursor, grown
                ' 20 pixels per side for pen width and anti-aliasing. With last vertex (100,100),
                ' old (120,110) and new (130,90), the union is (100,90)-(130,110), inflated to x
                ' 80, y 70, size 70x60.
                Dim rect As Rectangle = GetRectangle(_mousePosition, lastPoints(lastPoints.Count - 1))
                Dim rect2 As Rectangle = GetRectangle(location, lastPoints(lastPoints.Count - 1))
                Dim r As Rectangle = Rectangle.Union(rect2, rect)
                r.Inflate(20, 20)
                _map.Invalidate(r)
            End If

            ' Stored last, so that the next move can invalidate where this line was drawn.
            _mousePosition = location
        End If
    End Sub

    ''' <summary>
    ''' Returns the rectangle spanned by two corners in any order; width or height is zero when the
    ''' corners share that coordinate.
    ''' </summary>
    Private Shared Function GetRectangle(a As Point, b As Point) As Rectangle
        Dim x As Integer = Math.Min(a.X, b.X)
        Dim y As Integer = Math.Min(a.Y, b.Y)
        Dim w As Integer = Math.Abs(a.X - b.X)
        Dim h As Integer = Math.Abs(a.Y - b.Y)

        Return New Rectangle(x, y, w, h)
    End Function

    Public Sub OnMouseUp(location As Point, bRightMoseButton As Boolean)
        If _standBy Then Return

        If bRightMoseButton Then
            ' A part with fewer than two points is discarded rather than finished.
            If _Coordinates.Count > 1 Then
                ' The list instance is handed over and a new one is created below, so later clicks
                ' never alter a finished part.
                _previousParts.Add(_Coordinates)

                If _areaMode = True Then
                    _measureDialog.CurrentArea = _currentArea
                Else
                    ' Distance mode folds the current part's length into the finished total and
                    ' zeroes the live segment in the dialog.
                    _previousDistance += _currentDistance
                    _currentDistance = 0
                    _currentArea = 0

                    _measureDialog.Distance = 0
                    _measureDialog.TotalDistance = _previousDistance
                End If
            End If

            _Coordinates = New List(Of PointLatLng)
            _map.Invalidate()
        Else
            If _Coordinates Is Nothing Then
                _Coordinates = New List(Of PointLatLng)
            End If

            ' The segment is measured before the click is stored, because GetDist measures against
            ' the last stored point; for example, 200 plus a 50 segment makes 250.
            If _Coordinates.Count > 0 AndAlso _measureDialog.MeasureMode = Enums.MeasureMode.Distance Then
                Dim lastMouseLocation As PointLatLng = _map.FromLocalToLatLng(location.X, location.Y)
                Dim currentDistance As Double = GetDist(lastMouseLocation)
                _measureDialog.TotalDistance = _previousDistance + _currentDistance + currentDistance
                _currentDistance += currentDistance
            End If

            _Coordinates.Add(_map.FromLocalToLatLng(location.X, location.Y))

            ' Area is computed only once three points form a polygon.
            If _areaMode AndAlso _Coordinates.Count >= 3 Then
                _currentArea = GetArea(_Coordinates)
            End If

            _map.Invalidate()
        End If
    End Sub

    Public Sub OnUnload()
        ' Points are dropped and the dialog hidden only while Enabled; after the dialog has
        ' closed, only a repaint is requested.
        If Enabled Then
            _Coordinates = Nothing
            _previousParts = Nothing
            _measureDialog.Hide()
        End If

        _map.Invalidate()
    End Sub

    Private Sub DialogFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Enabled = False
        ' The next paint then sees the dialog as hidden and draws nothing.
        _map.Invalidate()
    End Sub

    Private Sub MeasureDialogMeasureModeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Changing mode drops all finished parts. A missing point list stays missing until the
        ' first click creates it. The lengths and the dialog's values are cleared with them.
        _previousParts.Clear()
        ' The second = is a comparison, so _areaMode becomes True only for Area mode.
        _areaMode = _measureDialog.MeasureMode = Enums.MeasureMode.Area

        If _Coordinates IsNot Nothing Then
            _Coordinates = New List(Of PointLatLng)
        End If
        ' Also resets the totals and the dialog's values.
        MeasureDialog_MeasurementsCleared(sender, e)

        _map.Invalidate()
    End Sub
End Class
