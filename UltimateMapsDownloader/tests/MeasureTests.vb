Imports GMap.NET

''' <summary>
''' Measure distance: the map's Measure item opens frmMeasureDialog, clicks on the map add points,
''' the dialog shows the length in the chosen unit, clears and closes
''' </summary>
<Collection("Program")>
Public Class MeasureTests

    Private Shared Sub ClickAt(ByVal map As frmMap, ByVal lat As Double, ByVal lng As Double, Optional ByVal button As MouseButtons = MouseButtons.Left)
        Dim p = Ui.Run(Function() map.GMap1.FromLatLngToLocal(New PointLatLng(lat, lng)))
        Assert.True(Ui.Run(Function() map.GMap1.ClientRectangle.Contains(CInt(p.X), CInt(p.Y))))
        MapViewTests.Mouse(map, "OnMouseDown", button, New Point(CInt(p.X), CInt(p.Y)))
        MapViewTests.Mouse(map, "OnMouseUp", button, New Point(CInt(p.X), CInt(p.Y)))
    End Sub

    Private Shared Function LabelText(ByVal dlg As Form, ByVal name As String) As String
        Return Ui.Run(Function() Ui.AllControls(dlg).Single(Function(c) c.Name = name).Text)
    End Function

    <Fact>
    Public Sub MeasuredLengthOfClickedPointsIsTheRealDistance()
        MapViewTests.WithMap(
            Sub(map)
                Ui.Run(Sub()
                           map.GMap1.Position = New PointLatLng(50.7, 11.7)
                           map.GMap1.Zoom = 5
                       End Sub)
                Ui.Click(map.RibbonControl1, "Measure")
                Dim dlg = Ui.Run(Function() Application.OpenForms.OfType(Of frmMeasureDialog)().Single(Function(f) f.Visible))
                Dim total = Function() Ui.Run(Function() dlg.TotalDistance)
                ClickAt(map, 48.856614, 2.3522219)    ' Paris
                ClickAt(map, 52.5200066, 13.404954)   ' Berlin: 877 km
                Assert.InRange(total(), 868000, 886000)
                ClickAt(map, 52.2296756, 21.0122287)  ' Warsaw: 517 km on
                Assert.InRange(total(), 1380000, 1408000)
                Ui.Run(Sub() dlg.cmbUnits.SelectedIndex = 0)
                Assert.Equal("Kilometers", LabelText(dlg, "lblTotalUnits"))
                ' Shown with its fraction, not rounded to whole kilometers
                Assert.Equal(total() / 1000, CDbl(LabelText(dlg, "lblTotalValue")), 3)
                ' A right click ends the line; a new line adds to the total
                ClickAt(map, 52.2296756, 21.0122287, MouseButtons.Right)
                ClickAt(map, 52.5200066, 13.404954)
                ClickAt(map, 48.856614, 2.3522219)
                Assert.InRange(total(), 2262000, 2292000)
                Ui.Run(Sub() dlg.btnClear.PerformClick())
                Assert.Equal(0.0, total())
                Assert.Equal("0", LabelText(dlg, "lblTotalValue"))
                Ui.Run(Sub() dlg.SimpleButton1.PerformClick())
                Assert.False(Ui.Run(Function() map.Measure.IsActive))
                ' Measure again: a new, empty measurement
                Ui.Click(map.RibbonControl1, "Measure")
                Dim dlg2 = Ui.Run(Function() Application.OpenForms.OfType(Of frmMeasureDialog)().Single(Function(f) f.Visible))
                ClickAt(map, 52.5200066, 13.404954)
                ClickAt(map, 52.2296756, 21.0122287)
                Assert.InRange(Ui.Run(Function() dlg2.TotalDistance), 511000, 523000)
                Ui.Click(map.RibbonControl1, "Measure")
                Assert.False(Ui.Run(Function() dlg2.Visible))
            End Sub)
    End Sub

End Class
