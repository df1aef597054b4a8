' Stand-in for GMap.NET (not served by NuGet): the shared tile manager with its disk cache and
' the GPX reader/writer, written from the map program's callers.
Imports System.IO
Imports System.Xml.Serialization
Imports GMap.NET.CacheProviders
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms

Namespace GMap.NET

    ''' <summary>Settings and services shared by every map: where tiles come from, the caches, GPX.</summary>
    Public Class GMaps
        Inherits Singleton(Of GMaps)

        Public Property Mode As AccessMode = AccessMode.ServerAndCache
        Public Property UseRouteCache As Boolean = True
        Public Property UseGeocoderCache As Boolean = True
        Public Property UsePlacemarkCache As Boolean = True
        Public ReadOnly Property PrimaryCache As New FileTileCache()

        ''' <summary>The folder of the disk cache (set by GMapControl.CacheLocation).</summary>
        Public Property CacheLocation As String
            Get
                Return PrimaryCache.Folder
            End Get
            Set(value As String)
                PrimaryCache.Folder = value
            End Set
        End Property

        ''' <summary>A tile of a provider, from the disk cache or the server as Mode says. Nothing when it
        ''' can't be had; a failure is given in exception.</summary>
        Public Function GetImageFrom(provider As GMapProvider, pos As GPoint, zoom As Integer, ByRef exception As Exception) As WindowsFormsImage
            Return GetImageFrom(provider, pos, zoom, Mode, exception)
        End Function

        Public Function GetImageFrom(provider As GMapProvider, pos As GPoint, zoom As Integer, mode As AccessMode, ByRef exception As Exception) As WindowsFormsImage
            exception = Nothing
            Try
                Dim data As Byte() = Nothing
                If mode <> AccessMode.ServerOnly Then data = PrimaryCache.GetImageFromCache(provider, pos, zoom)
                If data Is Nothing AndAlso mode <> AccessMode.CacheOnly Then
                    data = provider.GetTileData(pos, zoom)
                    If mode = AccessMode.ServerAndCache Then PrimaryCache.PutImageToCache(data, provider, pos, zoom)
                End If
                If data Is Nothing Then Return Nothing
                Using ms As New MemoryStream(data), img As Image = Image.FromStream(ms)
                    Return New WindowsFormsImage(New Bitmap(img))
                End Using
            Catch ex As Exception
                exception = ex
                Return Nothing
            End Try
        End Function

        Public Function SerializeGPX(targetInstance As gpxType) As String
            Using w As New Utf8StringWriter()
                Dim ns As New XmlSerializerNamespaces()
                ns.Add("", gpxType.GpxNamespace)
                Call New XmlSerializer(GetType(gpxType)).Serialize(w, targetInstance, ns)
                Return w.ToString()
            End Using
        End Function

        ''' <summary>The GPX 1.1 document of a text, or Nothing when it is none.</summary>
        Public Function DeserializeGPX(objectData As String) As gpxType
            Try
                Using r As New StringReader(objectData)
                    Return CType(New XmlSerializer(GetType(gpxType)).Deserialize(r), gpxType)
                End Using
            Catch ex As InvalidOperationException
                Return Nothing
            End Try
        End Function

        Private Class Utf8StringWriter
            Inherits StringWriter
            Public Overrides ReadOnly Property Encoding As System.Text.Encoding
                Get
                    Return New System.Text.UTF8Encoding(False)
                End Get
            End Property
        End Class
    End Class

End Namespace

Namespace GMap.NET.CacheProviders

    ''' <summary>Tiles kept on disk as Folder\TileCache\provider\zoom\x\y.png.</summary>
    Public Class FileTileCache
        Private m_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GMap.NET")

        Public Property Folder As String
            Get
                Return m_Folder
            End Get
            Set(value As String)
                ' The program's paths may hold Windows separators.
                m_Folder = If(Path.DirectorySeparatorChar = "/"c, value.Replace("\"c, "/"c), value)
            End Set
        End Property

        Private ReadOnly Property Root As String
            Get
                Return Path.Combine(Folder, "TileCache")
            End Get
        End Property

        Private Function TileFile(provider As GMapProvider, pos As GPoint, zoom As Integer) As String
            Return Path.Combine(Root, provider.Name, zoom.ToString(), pos.X.ToString(), pos.Y & ".png")
        End Function

        Public Function GetImageFromCache(provider As GMapProvider, pos As GPoint, zoom As Integer) As Byte()
            Dim file As String = TileFile(provider, pos, zoom)
            Return If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        End Function

        Public Sub PutImageToCache(data As Byte(), provider As GMapProvider, pos As GPoint, zoom As Integer)
            Dim file As String = TileFile(provider, pos, zoom)
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            IO.File.WriteAllBytes(file, data)
        End Sub

        ''' <summary>Deletes the tiles stored before a date, of one provider (its DbId) or of all
        ''' (Nothing); gives how many were deleted.</summary>
        Public Function DeleteOlderThan([date] As DateTime, type As Integer?) As Integer
            Dim folder As String = Root
            If type.HasValue Then folder = Path.Combine(Root, GMapProviders.List(type.Value).Name)
            If Not Directory.Exists(folder) Then Return 0
            Dim n As Integer = 0
            For Each file In Directory.GetFiles(folder, "*.png", SearchOption.AllDirectories)
                If IO.File.GetLastWriteTime(file) < [date] Then
                    IO.File.Delete(file)
                    n += 1
                End If
            Next
            Return n
        End Function
    End Class

End Namespace

Namespace GMap.NET.WindowsForms

    ''' <summary>A tile image; disposing it frees the image.</summary>
    Public Class WindowsFormsImage
        Implements IDisposable

        Public Property Img As Image

        Public Sub New(img As Image)
            Me.Img = img
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Img IsNot Nothing Then Img.Dispose()
            Img = Nothing
        End Sub
    End Class

End Namespace
