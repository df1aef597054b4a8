' Stand-in for GMap.NET (not served by NuGet): the GPX 1.1 types the map program reads and writes
' (only the fields it uses), for the framework's XmlSerializer. Field order is the schema's order.
Imports System.Xml.Serialization

Namespace GMap.NET

    ''' <summary>
    ''' Maps GPX 1.1 onto classes for XmlSerializer: gpx holds waypoint, route and track arrays in
    ''' the GPX namespace, and ele, time and geoidheight count as present only through their
    ''' Specified flags.
    ''' </summary>
    <XmlType([Namespace]:=gpxType.GpxNamespace), XmlRoot("gpx", [Namespace]:=gpxType.GpxNamespace, IsNullable:=False)>
    Public Class gpxType
        Public Const GpxNamespace As String = "http://www.topografix.com/GPX/1/1"

        <XmlElement("wpt")> Public wpt As wptType()
        <XmlElement("rte")> Public rte As rteType()
        <XmlElement("trk")> Public trk As trkType()
        <XmlAttribute> Public version As String = "1.1"
        <XmlAttribute> Public creator As String = "GMap.NET"
    End Class

    <XmlType([Namespace]:=gpxType.GpxNamespace)>
    Public Class wptType
        Public ele As Decimal
        <XmlIgnore> Public eleSpecified As Boolean
        Public time As DateTime
        <XmlIgnore> Public timeSpecified As Boolean
        Public geoidheight As Decimal
        <XmlIgnore> Public geoidheightSpecified As Boolean
        Public name As String
        Public cmt As String
        Public desc As String
        Public src As String
        <XmlElement("link")> Public link As linkType()
        Public sym As String
        Public type As String
        <XmlAttribute> Public lat As Decimal
        <XmlAttribute> Public lon As Decimal
    End Class

    <XmlType([Namespace]:=gpxType.GpxNamespace)>
    Public Class linkType
        Public text As String
        Public type As String
        <XmlAttribute(DataType:="anyURI")> Public href As String
    End Class

    <XmlType([Namespace]:=gpxType.GpxNamespace)>
    Public Class rteType
        Public name As String
        Public cmt As String
        Public desc As String
        <XmlElement("link")> Public link As linkType()
        Public type As String
        <XmlElement("rtept")> Public rtept As wptType()
    End Class

    <XmlType([Namespace]:=gpxType.GpxNamespace)>
    Public Class trkType
        Public name As String
        Public cmt As String
        Public desc As String
        <XmlElement("link")> Public link As linkType()
        Public type As String
        <XmlElement("trkseg")> Public trkseg As trksegType()
    End Class

    <XmlType([Namespace]:=gpxType.GpxNamespace)>
    Public Class trksegType
        <XmlElement("trkpt")> Public trkpt As wptType()
    End Class

End Namespace
