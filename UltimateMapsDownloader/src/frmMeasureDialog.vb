' Implements a measurement window that shows a partial distance, a total distance and an area,
' each converted into the unit picked in cmbUnits. Callers push raw values in through the
' Distance, TotalDistance and CurrentArea properties, and each setter multiplies by the current
' factor and writes the matching label. A change of unit swaps the factors and then re-assigns all
' three stored values, so the labels are redrawn without the caller resending anything. The Clear
' button only raises MeasurementsCleared, and resetting the values is left to whoever handles that
' event.
Imports DevExpress.XtraEditors


Public Class frmMeasureDialog

#Region "Class Variables"
    ''' <summary>
    ''' Multiplier applied to _currentArea before it is displayed; a value of 1 shows the stored
    ''' area unchanged.
    ''' </summary>
    Private _areaIntoSquareMeters As Double

    Private _areaUnitIndex As Integer
    Private _distIntoMeters As Double
    Private _distance As Double

    Private _distanceUnitIndex As Integer
    ''' <summary>
    ''' Controls whether Distance and TotalDistance refresh their labels.
    ''' </summary>
    Private _measureMode As MeasureMode = MeasureMode.Distance
#End Region

#Region "Static variables"
    ''' <summary>
    ''' Paired by position with _areaUnitNames, so each index selects both a factor and its name.
    ''' </summary>
    Private _areaUnitFactors As Double() = New Double() {1E-06, 0.0001, 1, 0.01, 3.86102159E-07, 0.000247105381, _
     10.7639104, 1.19599005}
    Private _areaUnitNames As String() = New String() {"Square Kilometers", "Hectares", "Square Meters", "Ares", "Square Miles", _
     "Acres", "Square Feet", "Square Yards"}
    ''' <summary>
    ''' Paired by position with _distanceUnitNames, which is the list shown in cmbUnits. The Meters
    ''' entry is 1, so a meter value times a factor gives the named unit: 1500 × 0.001 shows as 1.5
    ''' Kilometers.
    ''' </summary>
    Private _distanceUnitFactors As Double() = New Double() {0.001, 1, 10, 100, 1000, 0.000621371192, _
     0.000539956803, 1.0936133, 3.2808399, 39.3700787, 8.983152098E-06}
    Private _distanceUnitNames As String() = New String() {"Kilometers", "Meters", "Decimeters", "Centimeters", "Millimeters", _
     "Miles", "NauticalMiles", "Yards", "Feet", "Inches", _
     "DecimalDegrees"}

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new instance of <see cref="frmMeasureDialog"/>
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _measureMode = MeasureMode.Distance
        cmbUnits.Properties.Items.AddRange(_distanceUnitNames)
        ' Selecting an entry here can run cmbUnits_SelectedIndexChanged, which would take the area
        ' factor at position 1. The assignments below come afterwards, so both factors start at 1.
        cmbUnits.SelectedIndex = 1

        _distanceUnitIndex = 1
        _areaUnitIndex = 2

        _distIntoMeters = 1
        _areaIntoSquareMeters = 1
    End Sub
#End Region

#Region "Public properties"
    ''' <summary>
    ''' The value in the <b>PartialValue</b> label
    ''' </summary>
    Public Property Distance() As Double
        Get
            Return _distance
        End Get
        Set(ByVal value As Double)
            _distance = value
            ' The value is stored in every mode, so a later unit change can still redraw it even
            ' when the label is not updated now.
            If _measureMode = MeasureMode.Distance Then
                ' Fractions are shown to four places, so a short length in a large unit (kilometers,
                ' decimal degrees) does not round away to nothing.
                lblPartialValue.Text = (_distance * _distIntoMeters).ToString("#,##0.####")
            End If
        End Set
    End Property

    Private _totalDistance As Double

    ''' <summary>
    ''' The value assigned to this property will be displayed
    ''' in the <b>TotalValue</b> label.
    ''' </summary>
    Public Property TotalDistance() As Double
        Get
            Return _totalDistance
        End Get
        Set(ByVal value As Double)
            _totalDistance = value
            If _measureMode = MeasureMode.Distance Then
                lblTotalValue.Text = (_totalDistance * _distIntoMeters).ToString("#,##0.####")
            End If
        End Set
    End Property

    Private _currentArea As Double

    ''' <summary>
    ''' The value in the <b>TotalArea</b> label
    ''' </summary>
    Public Property CurrentArea() As Double
        Get
            Return _currentArea
        End Get
        Set(ByVal value As Double)
            _currentArea = value
            ' Unlike the distance setters, this one writes its label in every mode, even though
            ' frmMeasureDialog_Load hides that label.
            lblTotalArea.Text = (_currentArea * _areaIntoSquareMeters).ToString("#,##0.####")
        End Set
    End Property

    ''' <summary>
    ''' The current <see cref="MeasureMode"/>
    ''' </summary>
    Public Property MeasureMode() As MeasureMode
        Get
            Return _measureMode
        End Get
        Set(ByVal value As MeasureMode)
            ' Only stores the mode. It does not raise MeasureModeChanged or change the unit list.
            _measureMode = value
        End Set
    End Property
#End Region

#Region "ClassEvents"

    Public Event MeasureModeChanged As EventHandler
    Public Event MeasurementsCleared As EventHandler

#End Region

#Region "ClassEventHandlers"
    Private Sub AreaButton_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub OnMeasureModeChanged()
        RaiseEvent MeasureModeChanged(Me, New EventArgs())
    End Sub

    Private Sub DistanceButton_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
#End Region

#Region "ControlEventsHandlers"
    Private Sub cmbUnits_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbUnits.SelectedIndexChanged
        If MeasureMode = UltimateMapsDownloader.MeasureMode.Distance Then
            _distIntoMeters = _distanceUnitFactors(cmbUnits.SelectedIndex)
            ' The combo index comes from the 11-entry distance table, but the area table has only
            ' 8 entries. For Feet, Inches or DecimalDegrees the area factor therefore keeps its
            ' previous value.
            If cmbUnits.SelectedIndex < _areaUnitFactors.Length Then
                _areaIntoSquareMeters = _areaUnitFactors(cmbUnits.SelectedIndex)
            End If
        Else
            _distIntoMeters = _distanceUnitFactors(cmbUnits.SelectedIndex)
            If cmbUnits.SelectedIndex < _areaUnitFactors.Length Then
                _areaIntoSquareMeters = _areaUnitFactors(cmbUnits.SelectedIndex)
            End If
        End If
        ' Shows the chosen unit name next to the total value.
        lblTotalUnits.Text = cmbUnits.Text

        ' Re-assigns each stored value so that its setter reformats the label with the new
        ' factors.
        Me.Distance = _distance
        Me.TotalDistance = _totalDistance
        Me.CurrentArea = _currentArea
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Raises MeasurementsCleared only; the stored values and labels stay as they are until a
        ' handler sets new ones.
        RaiseEvent MeasurementsCleared(Me, EventArgs.Empty)
    End Sub

    Private Sub SimpleButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButton1.Click
        Me.Close()
    End Sub

#End Region

    Private Sub frmMeasureDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Hides the area labels when the form opens, so only the distance readouts are visible at
        ' first.
        lblAreaTitle.Visible = False
        lblTotalArea.Visible = False
    End Sub

End Class
