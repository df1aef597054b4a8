Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' Pin of a download area corner, or flag of a route's start or end
''' </summary>
Public Class PinMarker
    Inherits GMapMarker

    ''' <summary>
    ''' Pin2 is the default and is drawn as the yellow needle; the two route values are drawn as
    ''' flags.
    ''' </summary>
    Public Enum PinTypeEnum
        Pin2
        PinRouteStart
        PinRouteEnd
    End Enum

    Public Property PinType As PinTypeEnum = PinTypeEnum.Pin2

    Public Sub New(ByVal p As PointLatLng)
        MyBase.New(p)
        Me.Size = New Size(32, 32)
        ' The offset lifts the 32x32 image by its full height with no sideways shift, so its
        ' bottom-left corner sits on the position.
        Me.Offset = New Point(0, -32)
    End Sub

    Public Overrides Sub OnRender(ByVal g As Graphics)
        Dim img As Image
        ' Every value other than the two route types falls through to the needle image.
        Select Case PinType
            Case PinTypeEnum.PinRouteStart
                img = My.Resources.Resources.Flag2LeftRed
            Case PinTypeEnum.PinRouteEnd
                img = My.Resources.Resources.Flag3RightBlue_2
            Case Else
                img = My.Resources.Resources.NeedleLeftYellow_2
        End Select
        ' LocalPosition is the marker's point on screen, and the offset moves the image away from
        ' it.
        g.DrawImage(img, LocalPosition.X + Offset.X, LocalPosition.Y + Offset.Y, Size.Width, Size.Height)
    End Sub

End Class
