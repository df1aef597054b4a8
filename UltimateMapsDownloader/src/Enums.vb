Imports AlreLor.ApplicationBuildingBlocks

' The enums below are reached as Enums.Xxx through the project import "Enums", which names this
' root namespace, so MeasureMode (MeasureMode.vb) serves as Enums.MeasureMode without a copy.

''' <summary>
''' Map servers, one bit each, so that several can be chosen for a download
''' </summary>
<Flags()> _
Public Enum MapTypeFlag
    <EnumDescription("Google Hybrid")> GoogleHybrid = 1
    <EnumDescription("Google Map")> GoogleMap = 2
    <EnumDescription("Google Satellite")> GoogleSatellite = 4
    <EnumDescription("Google Terrain")> GoogleTerrain = 8
    <EnumDescription("OpenStreetMap")> OpenStreetMap = 16
    <EnumDescription("OpenCycleMap")> OpenCycleMap = 32
    <EnumDescription("OpenCycleMap Transport")> OpenCycleTransportMap = 64
    <EnumDescription("OpenCycleMap Landscape")> OpenCycleLandscapeMap = 128
    <EnumDescription("OpenSeaMap")> OpenSeaMap = 256
    <EnumDescription("Wikimapia")> Wikimapia = 512
    <EnumDescription("Bing Map")> BingMap = 1024
    <EnumDescription("Bing Satellite")> BingSatellite = 2048
    <EnumDescription("Bing Hybrid")> BingHybrid = 4096
    <EnumDescription("Bing London")> BingLondon = 8192
    <EnumDescription("Bing Ordnance Survey")> BingOrdnance = 16384
    <EnumDescription("Yahoo Hybrid")> YahooHybrid = 32768
    <EnumDescription("Yahoo Map")> YahooMap = 65536
    <EnumDescription("Yahoo Satellite")> YahooSatellite = 131072
    <EnumDescription("ArcGIS Map")> ArcGIS_Map = 262144
    <EnumDescription("ArcGIS Satellite")> ArcGIS_Satellite = 524288
    <EnumDescription("ArcGIS Terrain")> ArcGIS_Terrain = 1048576
    <EnumDescription("ArcGIS Topographic")> ArcGIS_Topo = 2097152
End Enum

''' <summary>
''' Zoom levels, bit n-1 is zoom n
''' </summary>
<Flags()> _
Public Enum ZoomLevels
    <EnumDescription("Zoom 1")> Zoom1 = 1
    <EnumDescription("Zoom 2")> Zoom2 = 2
    <EnumDescription("Zoom 3")> Zoom3 = 4
    <EnumDescription("Zoom 4")> Zoom4 = 8
    <EnumDescription("Zoom 5")> Zoom5 = 16
    <EnumDescription("Zoom 6")> Zoom6 = 32
    <EnumDescription("Zoom 7")> Zoom7 = 64
    <EnumDescription("Zoom 8")> Zoom8 = 128
    <EnumDescription("Zoom 9")> Zoom9 = 256
    <EnumDescription("Zoom 10")> Zoom10 = 512
    <EnumDescription("Zoom 11")> Zoom11 = 1024
    <EnumDescription("Zoom 12")> Zoom12 = 2048
    <EnumDescription("Zoom 13")> Zoom13 = 4096
    <EnumDescription("Zoom 14")> Zoom14 = 8192
    <EnumDescription("Zoom 15")> Zoom15 = 16384
    <EnumDescription("Zoom 16")> Zoom16 = 32768
    <EnumDescription("Zoom 17")> Zoom17 = 65536
    <EnumDescription("Zoom 18")> Zoom18 = 131072
    <EnumDescription("Zoom 19")> Zoom19 = 262144
    <EnumDescription("Zoom 20")> Zoom20 = 524288
End Enum

''' <summary>
''' Image formats of downloaded tiles
''' </summary>
Public Enum ImageTypes
    jpg = 0
    png = 1
    gif = 2
    bpm = 3
    tiff = 4
End Enum
