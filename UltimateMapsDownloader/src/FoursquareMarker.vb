Imports System.IO
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports AlreLor.FoursquareNET.Schema

''' <summary>
''' Marker of a Foursquare venue, shown with the icon of its first category
''' </summary>
Public Class FoursquareMarker
    Inherits GMapMarker

    Public Property Venue As Venue

    Public Sub New(ByVal v As Venue)
        MyBase.New(New PointLatLng(v.location.lat, v.location.lng))
        Me.Venue = v
        Me.Size = New Size(32, 32)
        Me.Offset = New Point(-16, -16)
        ' The map window shows the marker's info itself (a hint on hover): the map draws the
        ' tooltip only when "Always Show Marker Info" asks for it.
        Me.ToolTipMode = MarkerTooltipMode.Never
        Me.ToolTipText = MarkerName & vbCrLf & VenueDescription()
    End Sub

    Public ReadOnly Property MarkerName As String
        Get
            Return Venue.name
        End Get
    End Property

    ''' <summary>
    ''' The tooltip text after its first line (the name): the venue's description and the tips
    ''' added to it
    ''' </summary>
    Public ReadOnly Property MarkerDescription As String
        Get
            Return ToolTipText.Substring(ToolTipText.IndexOf(vbCrLf) + 2)
        End Get
    End Property

    ''' <summary>
    ''' Category, address, city and country of the venue, one a line
    ''' </summary>
    Private Function VenueDescription() As String
        Dim lines As New List(Of String)
        If Venue.categories IsNot Nothing AndAlso Venue.categories.Count > 0 Then lines.Add(Venue.categories(0).name)
        For Each s In New String() {Venue.location.address, Venue.location.city, Venue.location.country}
            If Not String.IsNullOrEmpty(s) Then lines.Add(s)
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    Public ReadOnly Property IconImage As Image
        Get
            If Venue.categories IsNot Nothing AndAlso Venue.categories.Count > 0 Then
                AddCategoryIcon(Venue.categories(0))
                If IconImages.Images.ContainsKey(Venue.categories(0).id) Then Return IconImages.Images(Venue.categories(0).id)
            End If
            Return My.Resources.Resources.foursquare_icon_36x36
        End Get
    End Property

    Public Overrides Sub OnRender(ByVal g As Graphics)
        g.DrawImage(IconImage, LocalPosition.X + Offset.X, LocalPosition.Y + Offset.Y, Size.Width, Size.Height)
    End Sub

#Region "Category icons"
    Private Shared m_IconImages As ImageList = Nothing

    ''' <summary>
    ''' Category icons keyed by category id
    ''' </summary>
    Public Shared ReadOnly Property IconImages As ImageList
        Get
            If m_IconImages Is Nothing Then ReloadIconImages()
            Return m_IconImages
        End Get
    End Property

    Private Shared ReadOnly Property IconFolder As String
        Get
            Return Path.Combine(MyAppSettings.CacheLocation, "Foursquare")
        End Get
    End Property

    ''' <summary>
    ''' Downloads the category's icon into the cache folder, once
    ''' </summary>
    Public Shared Sub AddCategoryIcon(ByVal category As Category)
        If IconImages.Images.ContainsKey(category.id) OrElse category.icon Is Nothing Then Return
        Dim size As Integer = 32
        If category.icon.sizes IsNot Nothing AndAlso category.icon.sizes.Count > 0 AndAlso Not category.icon.sizes.Contains(size) Then size = category.icon.sizes(0)
        Directory.CreateDirectory(IconFolder)
        Dim file = Helpers.DownloadImageFromWeb(category.icon.prefix & size & category.icon.name, "~\Foursquare\" & category.id & ".png")
        AddIcon(category.id, file)
    End Sub

    ''' <summary>
    ''' Loads the icons cached before
    ''' </summary>
    Public Shared Sub ReloadIconImages()
        Dim imgs As New ImageList
        imgs.ColorDepth = ColorDepth.Depth32Bit
        imgs.ImageSize = New Size(32, 32)
        m_IconImages = imgs
        If Directory.Exists(IconFolder) Then
            For Each file In Directory.GetFiles(IconFolder, "*.png")
                AddIcon(Path.GetFileNameWithoutExtension(file), file)
            Next
        End If
    End Sub

    Private Shared Sub AddIcon(ByVal id As String, ByVal file As String)
        Using fs = IO.File.OpenRead(file), img = Image.FromStream(fs)
            m_IconImages.Images.Add(id, New Bitmap(img))
        End Using
    End Sub
#End Region

End Class
