' Stand-in for GMap.NET (not served by NuGet): the plain values the map program uses, written
' from its callers.
Imports System.ComponentModel
Imports System.Globalization

Namespace GMap.NET

    ''' <summary>A point of the earth in degrees; (0, 0) counts as empty.</summary>
    <Serializable>
    Public Structure PointLatLng
        Public Shared ReadOnly Empty As New PointLatLng()
        Public Property Lat As Double
        Public Property Lng As Double

        Public Sub New(lat As Double, lng As Double)
            Me.Lat = lat
            Me.Lng = lng
        End Sub

        ''' <summary>
        ''' In this stub emptiness comes from the values alone, so a point built as New
        ''' PointLatLng(0, 0) is empty and equals Empty. In GMap.NET, a point set through its
        ''' constructor or its properties is not empty even at (0, 0), and equality also compares
        ''' that emptiness.
        ''' </summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Lat = 0 AndAlso Lng = 0
            End Get
        End Property

        Public Shared Operator =(a As PointLatLng, b As PointLatLng) As Boolean
            Return a.Lat = b.Lat AndAlso a.Lng = b.Lng
        End Operator

        Public Shared Operator <>(a As PointLatLng, b As PointLatLng) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is PointLatLng AndAlso Me = DirectCast(obj, PointLatLng)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Lat.GetHashCode() Xor (Lng.GetHashCode() << 1)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.CurrentCulture, "{{Lat={0}, Lng={1}}}", Lat, Lng)
        End Function
    End Structure

    ''' <summary>A pixel or a tile number.</summary>
    Public Structure GPoint
        Public Property X As Long
        Public Property Y As Long

        Public Sub New(x As Long, y As Long)
            Me.X = x
            Me.Y = y
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{{X={0}, Y={1}}}", X, Y)
        End Function
    End Structure

    ''' <summary>A size in degrees: latitude height, then longitude width.</summary>
    Public Structure SizeLatLng
        Public Property HeightLat As Double
        Public Property WidthLng As Double

        Public Sub New(heightLat As Double, widthLng As Double)
            Me.HeightLat = heightLat
            Me.WidthLng = widthLng
        End Sub
    End Structure

    ''' <summary>An area given by its top left corner and its size in degrees.</summary>
    Public Structure RectLatLng
        Public Shared ReadOnly Empty As New RectLatLng()
        Public Property Lat As Double
        Public Property Lng As Double
        Public Property HeightLat As Double
        Public Property WidthLng As Double

        Public Sub New(topLeft As PointLatLng, size As SizeLatLng)
            Lat = topLeft.Lat
            Lng = topLeft.Lng
            HeightLat = size.HeightLat
            WidthLng = size.WidthLng
        End Sub

        Public Shared Function FromLTRB(leftLng As Double, topLat As Double, rightLng As Double, bottomLat As Double) As RectLatLng
            Return New RectLatLng(New PointLatLng(topLat, leftLng), New SizeLatLng(topLat - bottomLat, rightLng - leftLng))
        End Function

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return HeightLat <= 0 AndAlso WidthLng <= 0
            End Get
        End Property

        Public ReadOnly Property LocationTopLeft As PointLatLng
            Get
                Return New PointLatLng(Lat, Lng)
            End Get
        End Property

        Public ReadOnly Property LocationRightBottom As PointLatLng
            Get
                Return New PointLatLng(Lat - HeightLat, Lng + WidthLng)
            End Get
        End Property
    End Structure

    ''' <summary>The address found for a point.</summary>
    Public Class Placemark
        Public Property Address As String

        Public Sub New()
        End Sub

        Public Sub New(address As String)
            Me.Address = address
        End Sub
    End Class

    Public Enum GeoCoderStatusCode
        Unknow = -1
        G_GEO_SUCCESS = 200
        G_GEO_SERVER_ERROR = 500
        G_GEO_UNKNOWN_ADDRESS = 602
    End Enum

    ''' <summary>Where map tiles are taken from.</summary>
    Public Enum AccessMode
        ServerOnly
        ServerAndCache
        CacheOnly
    End Enum

    ''' <summary>The languages a map server takes; the description is the code sent to it.</summary>
    Public Enum LanguageType
        <Description("ar")> Arabic
        <Description("bg")> Bulgarian
        <Description("ca")> Catalan
        <Description("zh-CN")> ChineseSimplified
        <Description("zh-TW")> ChineseTraditional
        <Description("hr")> Croatian
        <Description("cs")> Czech
        <Description("da")> Danish
        <Description("nl")> Dutch
        <Description("en")> English
        <Description("fi")> Finnish
        <Description("fr")> French
        <Description("de")> German
        <Description("el")> Greek
        <Description("he")> Hebrew
        <Description("hi")> Hindi
        <Description("hu")> Hungarian
        <Description("id")> Indonesian
        <Description("it")> Italian
        <Description("ja")> Japanese
        <Description("ko")> Korean
        <Description("lt")> Lithuanian
        <Description("lv")> Latvian
        <Description("no")> Norwegian
        <Description("pl")> Polish
        <Description("pt")> Portuguese
        <Description("ro")> Romanian
        <Description("ru")> Russian
        <Description("sr")> Serbian
        <Description("sk")> Slovak
        <Description("sl")> Slovenian
        <Description("es")> Spanish
        <Description("sv")> Swedish
        <Description("th")> Thai
        <Description("tr")> Turkish
        <Description("uk")> Ukrainian
        <Description("vi")> Vietnamese
    End Enum

    ''' <summary>One shared instance of T.</summary>
    Public Class Singleton(Of T As New)
        Private Shared ReadOnly m_Instance As New T()

        Public Shared ReadOnly Property Instance As T
            Get
                Return m_Instance
            End Get
        End Property
    End Class

End Namespace
