Imports System.IO
Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' Marker of the user's places: a point of the map or a GPX waypoint, shown with its POI icon
''' </summary>
Public Class UmdMarker
    Inherits GMapMarker

    ''' <summary>
    ''' The GPX waypoint the marker was read from; Nothing for a marker set on the map
    ''' </summary>
    Public m_wptWaypoint As wptType = Nothing

    Public Property MarkerName As String = ""
    ''' <summary>
    ''' The marker's description: its ToolTipText, which the map project file keeps as "Text"
    ''' </summary>
    Public Property MarkerDescription As String
        Get
            Return ToolTipText
        End Get
        Set(ByVal value As String)
            ToolTipText = value
        End Set
    End Property
    ''' <summary>
    ''' POI key "Group#Name" of IconImages
    ''' </summary>
    Public Property Category As String = ""
    Public Property URL As String = ""
    Public Property CanDragMarker As Boolean = True
    Public Property MarkerGUID As Guid = Guid.Empty

    Public Sub New(ByVal p As PointLatLng)
        MyBase.New(p)
        Me.Size = New Size(32, 32)
        Me.Offset = New Point(-16, -32)
        Me.ToolTip = New InfoToolTip()
    End Sub

    Public Sub New(ByVal wpt As wptType)
        Me.New(New PointLatLng(Convert.ToDouble(wpt.lat), Convert.ToDouble(wpt.lon)))
        m_wptWaypoint = wpt
    End Sub

    ''' <summary>
    ''' The icon of the marker's POI, or the default marker icon
    ''' </summary>
    Public ReadOnly Property IconImage As Image
        Get
            Dim imgs = IconImages
            If Category <> "" AndAlso imgs.Images.ContainsKey(Category) Then
                Return imgs.Images(Category)
            End If
            Return My.Resources.Resources.tag_32x32
        End Get
    End Property

    Public Overrides Sub OnRender(ByVal g As Graphics)
        g.DrawImage(IconImage, LocalPosition.X + Offset.X, LocalPosition.Y + Offset.Y, Size.Width, Size.Height)
    End Sub

    ''' <summary>
    ''' The box "Always Show Marker Info" draws: the marker's name and description, as its hover
    ''' info shows them
    ''' </summary>
    Private Class InfoToolTip
        Inherits GMap.NET.WindowsForms.ToolTips.GMapToolTip

        Public Overrides Sub OnRender(ByVal g As Graphics, ByVal marker As GMapMarker)
            Dim text As String = marker.ToolTipText
            With DirectCast(marker, UmdMarker)
                marker.ToolTipText = (.MarkerName & vbCrLf & .MarkerDescription).Trim()
            End With
            MyBase.OnRender(g, marker)
            marker.ToolTipText = text
        End Sub
    End Class

#Region "POI icons"
    Private Shared m_IconImages As ImageList = Nothing

    ''' <summary>
    ''' POI icons keyed "Group#Name", read from the POI folder beside the program
    ''' </summary>
    Public Shared ReadOnly Property IconImages As ImageList
        Get
            If m_IconImages Is Nothing Then ReloadIconImages()
            Return m_IconImages
        End Get
    End Property

    Public Shared Sub ReloadIconImages()
        Dim imgs As New ImageList
        imgs.ColorDepth = ColorDepth.Depth32Bit
        imgs.ImageSize = New Size(32, 32)
        Dim folder As String = Path.Combine(Application.StartupPath, "POI")
        If Directory.Exists(folder) Then
            For Each groupFolder In Directory.GetDirectories(folder).OrderBy(Function(f) f)
                For Each file In Directory.GetFiles(groupFolder, "*.png").OrderBy(Function(f) f)
                    Using img = Image.FromFile(file)
                        imgs.Images.Add(Path.GetFileName(groupFolder) & "#" & Path.GetFileNameWithoutExtension(file), New Bitmap(img))
                    End Using
                Next
            Next
        End If
        m_IconImages = imgs
    End Sub
#End Region

End Class
