' Lets the user pick a latitude/longitude rectangle, one or more map types and one or more zoom
' levels, then downloads every tile covering that rectangle on a BackgroundWorker and writes the
' results to disk. The Run button validates the form, stores the options in MyAppSettings and
' starts the worker. DoWork first counts the tiles of every selected zoom and map type pair so the
' user can confirm the total, then hands each pair to DownloadMap. DownloadMap orders the tiles
' into a column-major matrix, fetches each through GetTileImage and names it with GetTilePath.
' Depending on the options it writes single tiles, blocks of tiles, one combined image, world
' files and a tab-separated coordinates file. The progress counters are fields shared by DoWork,
' DownloadMap, GetTileImage and RunWorkerCompleted, which reports the totals and unlocks the
' controls.
Imports System.Drawing.Imaging
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.Drawing.Drawing2D
Imports System.Text

Public Class frmDownloadMap

#Region "Constructors"
    ''' <summary>
    ''' Stores the project before InitializeComponent. After construction a caller can preset the
    ''' corners, provider, zoom and description through the public properties, and Load then copies
    ''' m_MapProvider and m_Zoom into the flag editors.
    ''' </summary>
    Sub New(ByVal UmdProject As UmdProject)
        m_UmdProject = UmdProject
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
#End Region

#Region "Constants, Fields, Enums"

    Const c_Language As String = "en"

    Dim m_SaveTiles As Boolean = True
    Dim m_SaveMapImage As Boolean = True
    ''' <summary>
    ''' Set from the format dropdown in btnRun_Click before the worker starts, then read through
    ''' SaveImageFormat and SaveImageFormatExtension while files are saved.
    ''' </summary>
    Dim m_ImageFormat As ImageFormat = Imaging.ImageFormat.Jpeg
    ''' <summary>
    ''' The counting pass in DoWork sets m_TotalTiles. m_CurrentTile grows once per processed tile,
    ''' and m_TotalDownloadErrors grows once per failed overlay fetch or failed tile composition in
    ''' GetTileImage.
    ''' </summary>
    Dim m_TotalTiles As Integer = 0
    Dim m_TotalDownloadErrors As Integer = 0
    Dim m_CurrentTile As Integer = 0

    Dim m_UmdProject As UmdProject = Nothing

    ''' <summary>
    ''' The map type. 
    ''' </summary>
    Dim m_MapProvider As GMapProvider = GMapProviders.BingSatelliteMap

    ''' <summary>
    ''' The Zoom level.
    ''' </summary>
    Dim m_Zoom As Integer = 18

#End Region

#Region "Properties"

    Private ReadOnly Property SaveImageFormat As Imaging.ImageFormat
        Get
            SyncLock m_ImageFormat
                Return m_ImageFormat
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Lower-cased name of the chosen ImageFormat, used as the file extension: Png gives png, and
    ''' jpeg is shortened to jpg. Every caller appends it after a dot.
    ''' </summary>
    Private ReadOnly Property SaveImageFormatExtension As String
        Get
            Dim sTmp As String = m_ImageFormat.ToString.ToLower
            If sTmp = "jpeg" Then
                sTmp = "jpg"
            End If
            Return sTmp
        End Get
    End Property

    ''' <summary>
    ''' Left Top corner of download Lat/long
    ''' </summary>
    Public Property FirstCorner As PointLatLng
        Get
            ' Reads the corner straight from the numeric editors. DoWork reorders the two corners
            ' anyway, so either diagonal pair gives the same area.
            Return New PointLatLng(Convert.ToDouble(nmbLeftTopLat.Value), Convert.ToDouble(nmbLeftTopLng.Value))
        End Get
        Set(ByVal value As PointLatLng)
            nmbLeftTopLat.Value = value.Lat
            nmbLeftTopLng.Value = value.Lng
        End Set
    End Property

    ''' <summary>
    ''' Right bottom corner of download Lat/long
    ''' </summary>
    Public Property SecondCorner As PointLatLng
        Get
            Return New PointLatLng(Convert.ToDouble(nmbRightBottomLat.Value), Convert.ToDouble(nmbRightBottomLng.Value))
        End Get
        Set(ByVal value As PointLatLng)
            nmbRightBottomLat.Value = value.Lat
            nmbRightBottomLng.Value = value.Lng
        End Set
    End Property

    ''' <summary>
    ''' The map type. 
    ''' </summary>
    Public Property MapProvider As GMapProvider
        Get
            Return m_MapProvider
        End Get
        Set(value As GMapProvider)
            m_MapProvider = value
        End Set
    End Property

    ''' <summary>
    ''' The Zoom level.
    ''' </summary>
    Public Property ZoomLevel As Integer
        Get
            Return m_Zoom
        End Get
        Set(value As Integer)
            m_Zoom = value
        End Set
    End Property

    ''' <summary>
    ''' Map Description
    ''' </summary>
    Public Property MapDescription As String
        Get
            ' A blank description falls back to text built from both corners. The result becomes
            ' part of folder and file names through GetTilePath and the larger image names.
            Dim sTmp As String = txtMapDescription.Text.Trim
            If sTmp = "" Then
                Return String.Format("TopLeft {0} BottomRight {1}", FirstCorner.ToString, SecondCorner.ToString)
            Else
                Return txtMapDescription.Text.Trim
            End If
        End Get
        Set(value As String)
            txtMapDescription.Text = value
        End Set
    End Property

#End Region

#Region "Form's Events"

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            lblStatus.Text = "Ultimate Maps Downloader"
            prgrsBar.EditValue = 0
            ' In this mode tiles fetched through GMaps.Instance use both the server and the local
            ' cache. The cache-only option relies on this, since it fetches tiles without saving
            ' them.
            GMaps.Instance.Mode = AccessMode.ServerAndCache


            flgServers.FlagsEnum = GetType(Enums.MapTypeFlag)
            ' The flag editor shows one bit per map type, so the single default provider is
            ' converted to its flag value.
            flgServers.Value = Helpers.GmapMapProvider2UmdMapType(m_MapProvider)

            flgZoomLevels.FlagsEnum = GetType(Enums.ZoomLevels)

            ' Bit n of the zoom flags stands for zoom n+1, which matches the 2 ^ iCurrentZoomLevel
            ' test in DoWork. For example, the default zoom 18 sets bit 17, value 131072.
            flgZoomLevels.Value = 2 ^ (m_Zoom - 1)

            Helpers.fillDropDownListWithEnums(ddlImageFormat, GetType(Enums.ImageTypes), False)
            ' The dropdown holds enum values as decimal strings, hence the D format. btnRun_Click
            ' and CreateEsriWorldFile convert them back with CInt.
            ddlImageFormat.EditValue = MyAppSettings.SelectedImageFormat.ToString("D")
            txtPath.Text = MyAppSettings.DownloadMapPath

            chkCombineTilesIntoLargeImage.Checked = MyAppSettings.chkCombineTilesIntoLargeImage
            chkCombinetilesinlargertiles.Checked = MyAppSettings.chkCombinetilesinlargertiles
            chkCreateEsriJgwFile.Checked = MyAppSettings.chkCreateEsriJgwFile
            chkCreateTxtFileWithTileCoordinates.Checked = MyAppSettings.chkCreateTxtFileWithTileCoordinates
            chkJustCacheTilesForOfflineUse.Checked = MyAppSettings.chkJustCacheTilesForOfflineUse
            chkSaveDownloadedTilesontheDisk.Checked = MyAppSettings.chkSaveDownloadedTilesontheDisk

            nmbLargerTileSize.Value = MyAppSettings.nmbLargerTileSize

            ' Filling the patterns also sets the combo text from settings, which raises
            ' TextChanged and refreshes the sample tile name.
            FillTleNamePatterns()

        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub btnBrowswFolder_Click(sender As Object, e As EventArgs) Handles btnBrowswFolder.Click
        Try
            Dim fbDlg As New FolderBrowserDialog
            fbDlg.Description = "Please select  or create folder where to download tiles and map images."
            Dim dlgResult As DialogResult = fbDlg.ShowDialog()
            If dlgResult = Windows.Forms.DialogResult.OK Then
                txtPath.Text = fbDlg.SelectedPath
            End If

        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Try

            ' One button both starts and stops. When the worker is idle it starts a run; while the
            ' worker is busy it requests cancellation.
            If Not BackgroundWorker1.IsBusy Then
                If Not ValidateData() Then Exit Sub

                ' An unknown value throws before any control is locked, so the form stays editable
                ' after the error is reported.
                Select Case CInt(ddlImageFormat.EditValue)
                    Case Enums.ImageTypes.bpm
                        m_ImageFormat = Imaging.ImageFormat.Bmp
                    Case Enums.ImageTypes.gif
                        m_ImageFormat = Imaging.ImageFormat.Gif
                    Case Enums.ImageTypes.jpg
                        m_ImageFormat = Imaging.ImageFormat.Jpeg
                    Case Enums.ImageTypes.png
                        m_ImageFormat = Imaging.ImageFormat.Png
                    Case Enums.ImageTypes.tiff
                        m_ImageFormat = Imaging.ImageFormat.Tiff
                    Case Else
                        Throw New Exception("Unknown image format")
                End Select

                ' DoWork and DownloadMap read these controls during the run, so they stay locked
                ' until RunWorkerCompleted enables them again.
                grpLeftTop.Enabled = False : grpRBot.Enabled = False : grpSave.Enabled = False : flgServers.Enabled = False
                flgZoomLevels.Enabled = False : txtMapDescription.Enabled = False
                chkJustCacheTilesForOfflineUse.Enabled = False

                btnRun.Text = "Stop"
                btnRun.ImageIndex = 1

                ' The options are saved before the worker starts, so they persist even if the run
                ' is cancelled or fails.
                MyAppSettings.ZoomLevels = flgZoomLevels.Value
                MyAppSettings.DownloadServers = flgServers.Value
                MyAppSettings.SelectedImageFormat = CInt(ddlImageFormat.EditValue)
                MyAppSettings.DownloadMapPath = txtPath.Text.Trim

                MyAppSettings.TileNamePattern = cmbTileName.Text

                MyAppSettings.chkCombineTilesIntoLargeImage = chkCombineTilesIntoLargeImage.Checked
                MyAppSettings.chkCombinetilesinlargertiles = chkCombinetilesinlargertiles.Checked
                MyAppSettings.chkCreateEsriJgwFile = chkCreateEsriJgwFile.Checked
                MyAppSettings.chkCreateTxtFileWithTileCoordinates = chkCreateTxtFileWithTileCoordinates.Checked
                MyAppSettings.chkJustCacheTilesForOfflineUse = chkJustCacheTilesForOfflineUse.Checked
                MyAppSettings.chkSaveDownloadedTilesontheDisk = chkSaveDownloadedTilesontheDisk.Checked
                MyAppSettings.nmbLargerTileSize = Convert.ToInt32(nmbLargerTileSize.Value)

                BackgroundWorker1.RunWorkerAsync()

            Else
                ' Only requests cancellation. The worker stops at its next CancellationPending
                ' check between tiles, and RunWorkerCompleted then restores the controls and shows
                ' the totals.
                BackgroundWorker1.CancelAsync()
                btnRun.Text = "Start"
                Helpers.ShowInfo("Downloading canceled", "Ultimate Maps Downloader")
            End If
        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            ' The corners are normalised with Max and Min, so corners entered in either diagonal
            ' order give the same rectangle. For example, (5, 25) and (10, 20) give top-left (10,
            ' 20) with a span of 5 degrees in both latitude and longitude.
            Dim gpAreaTopLeftLatLong As New PointLatLng(Convert.ToDouble(nmbLeftTopLat.Value), Convert.ToDouble(nmbLeftTopLng.Value))
            Dim gpAreaRightBottomLatLong As New PointLatLng(Convert.ToDouble(nmbRightBottomLat.Value), Convert.ToDouble(nmbRightBottomLng.Value))

            Dim dblLeftTopLat As Double, dblLeftTopLng As Double, dblRBLat As Double, dblRBLng As Double
            dblLeftTopLat = Math.Max(gpAreaTopLeftLatLong.Lat, gpAreaRightBottomLatLong.Lat)
            dblLeftTopLng = Math.Min(gpAreaTopLeftLatLong.Lng, gpAreaRightBottomLatLong.Lng)
            dblRBLat = Math.Min(gpAreaTopLeftLatLong.Lat, gpAreaRightBottomLatLong.Lat)
            dblRBLng = Math.Max(gpAreaTopLeftLatLong.Lng, gpAreaRightBottomLatLong.Lng)

            ' The size is the latitude span followed by the longitude span. Both are non-negative
            ' after the normalisation above.
            Dim sizeSourceRectangle As New SizeLatLng(dblLeftTopLat - dblRBLat, dblRBLng - dblLeftTopLng)
            Dim SourceRectangle As New RectLatLng(New PointLatLng(dblLeftTopLat, dblLeftTopLng), sizeSourceRectangle)

            ' This local variable shadows the field of the same name, so looping over providers
            ' does not change the MapProvider property.
            Dim m_MapProvider As GMapProvider = Nothing
            ' Both values are bit masks: bit n of maxzoom selects zoom n+1, and bit n of
            ' maxservers selects one map type.
            Dim maxzoom As Integer = flgZoomLevels.Value
            Dim maxservers As Integer = flgServers.Value

            ' The counters are reset for each run. The first pass only counts tiles, so the
            ' confirmation and the progress percentages have a total to work from.
            m_CurrentTile = 0
            m_TotalTiles = 0
            m_TotalDownloadErrors = 0

            For iCurrentZoomLevel As Integer = 0 To System.Enum.GetValues(GetType(Enums.ZoomLevels)).Length - 1
                ' 2 ^ n is a Double. And-ing it with the mask yields a nonzero number when bit n
                ' is set, which counts as True. For example, mask 5 (binary 101) selects zoom 1
                ' and zoom 3.
                If 2 ^ iCurrentZoomLevel And maxzoom Then
                    ' Bit 9, value 512, is zoom 10. Any selected zoom above 10 on an unregistered
                    ' product shows the message and returns from DoWork before anything is
                    ' downloaded.
                    If 2 ^ iCurrentZoomLevel > 512 AndAlso Not MyAppSettings.IsRegisteredProduct Then
                        Helpers.ShowInfo("Sorry. You can't select zoom level greater then 10 in trial version. Please register your product to access all available features.", "Ultimate Maps Downloader")
                        Exit Sub
                    End If

                    ' Reset for each zoom level, so the max-zoom question is asked at most once
                    ' per zoom, even when several selected providers exceed it.
                    Dim bMaxZoomWarning As Boolean = False
                    For iCurrentServer As Integer = 0 To 22
                        If 2 ^ iCurrentServer And maxservers Then
                            Dim iMaxZoom As Integer = 0
                            m_MapProvider = Helpers.UmdMapType2GmapMapProvider(2 ^ iCurrentServer)
                            ' A provider that declares no maximum zoom is treated as supporting
                            ' zoom levels up to 20.
                            If Not m_MapProvider.MaxZoom.HasValue Then
                                iMaxZoom = 20
                            Else
                                iMaxZoom = m_MapProvider.MaxZoom
                            End If

                            ' The provider is initialised before its projection is used to list
                            ' tiles.
                            If Not m_MapProvider.IsInitialized Then
                                m_MapProvider.OnInitialized()
                            End If

                            ' Declining the question ends DoWork before any download. Accepting
                            ' lets the run request tiles the server may lack, and those failures
                            ' may then be counted as download errors.
                            If iCurrentZoomLevel + 1 > iMaxZoom Then
                                If Not bMaxZoomWarning Then
                                    If Not Helpers.ShowConfirm(String.Format("Warning: Maximum zoom of map type {0} is {1}. Your selected zoom is {2}. Do you still want to try to downloading map with zoom {2}?", _
                                                                             EnumDescriptionAttribute.GetEnumDescription(Helpers.GmapMapProvider2UmdMapType(m_MapProvider)), iMaxZoom, iCurrentZoomLevel + 1), "Ultimate Maps Downloader") Then
                                        Exit Sub
                                    End If
                                    bMaxZoomWarning = True
                                End If
                            End If


                            ' Here the list is only counted; the second pass builds it again. The
                            ' padding argument of 0 asks for no extra tiles around the rectangle.
                            Dim allTiles As List(Of GPoint) = m_MapProvider.Projection.GetAreaTileList(SourceRectangle, iCurrentZoomLevel + 1, 0)
                            allTiles.TrimExcess()
                            m_TotalTiles += allTiles.Count
                        End If
                    Next
                End If
            Next

            ' Declining here ends DoWork. RunWorkerCompleted still runs and reports 0 tiles
            ' downloaded out of the counted total.
            If Not Helpers.ShowConfirm(String.Format("Total number of tiles for download is {0}. Are you sure you want to start download?", m_TotalTiles), "Ultimate Maps Downloader") Then Exit Sub

            ' The second pass walks the same zoom and map type pairs in the same order and hands
            ' each to DownloadMap, which writes its own files. Cancellation is checked before each
            ' zoom and again before each provider.
            For iCurrentZoomLevel As Integer = 0 To System.Enum.GetValues(GetType(Enums.ZoomLevels)).Length - 1

                If BackgroundWorker1.CancellationPending Then Exit Sub
                If 2 ^ iCurrentZoomLevel And maxzoom Then
                    For iCurrentServer As Integer = 0 To System.Enum.GetValues(GetType(Enums.MapTypeFlag)).Length - 1
                        If 2 ^ iCurrentServer And maxservers Then
                            ' Exit For leaves only the provider loop; the check before the next
                            ' zoom then leaves DoWork.
                            If BackgroundWorker1.CancellationPending Then Exit For
                            m_MapProvider = Helpers.UmdMapType2GmapMapProvider(2 ^ iCurrentServer)
                            If Not m_MapProvider.IsInitialized Then
                                m_MapProvider.OnInitialized()
                            End If
                            Dim allTiles As List(Of GPoint) = m_MapProvider.Projection.GetAreaTileList(SourceRectangle, iCurrentZoomLevel + 1, 0)
                            allTiles.TrimExcess()

                            DownloadMap(allTiles, iCurrentZoomLevel + 1, m_MapProvider)

                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread with the percentage and the file name that DownloadMap passes to
    ''' ReportProgress.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        prgrsBar.EditValue = e.ProgressPercentage
        lblStatus.Text = CStr(e.UserState)
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            lblStatus.Text = "Ultimate Maps Downloader"
            btnRun.Text = "Start"
            btnRun.ImageIndex = 0
            ' The save options stay greyed while cache-only is checked, as the CheckedChanged
            ' handler sets them.
            grpLeftTop.Enabled = True : grpRBot.Enabled = True : grpSave.Enabled = True : flgServers.Enabled = True
            txtMapDescription.Enabled = True : flgZoomLevels.Enabled = True : chkJustCacheTilesForOfflineUse.Enabled = True
            ' The {2} placeholder is appended only when errors occurred; otherwise String.Format
            ' ignores the unused third argument. m_CurrentTile also counts tiles whose image came
            ' back empty.
            Dim sTmp As String = "Finish. Total tiles downloaded {0}/{1}."
            If m_TotalDownloadErrors > 0 Then
                sTmp &= " Missing tiles due to downloading error or missing server images for large zoom levels: {2}."
            End If
            Helpers.ShowInfo(String.Format(sTmp, m_CurrentTile, m_TotalTiles, m_TotalDownloadErrors), "Ultimate Maps Downloader")
        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.tilevendor.example")
        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub chkJustCacheTilesForOfflineUse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJustCacheTilesForOfflineUse.CheckedChanged
        ' The switch sits in grpSave itself, so it stays enabled and only the other options are greyed.
        For Each c As Control In grpSave.Controls
            c.Enabled = c Is chkJustCacheTilesForOfflineUse OrElse Not chkJustCacheTilesForOfflineUse.Checked
        Next
    End Sub

    Private Sub nmbLargerTileSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nmbLargerTileSize.ValueChanged
        ' The multiplier is squared into standard tiles, and the label assumes 256-pixel tiles:
        ' for example, 4 shows 1024x1024 pixels. DownloadMap itself uses the real tile size.
        lblLargeTileSize.Text = String.Format("Larger tile size: {0}x{0} pixels", nmbLargerTileSize.Value * 256)
    End Sub

    Private Sub chkCombinetilesinlargertiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCombinetilesinlargertiles.CheckedChanged
        ' The multiplier only matters while larger tiles are on; otherwise DownloadMap uses 1.
        nmbLargerTileSize.Enabled = chkCombinetilesinlargertiles.Checked
    End Sub

    Private Sub cmbTileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTileName.TextChanged
        ' Previews the pattern with fixed sample values plus the current description and first
        ' corner. It goes through the same GetTilePath as the download, so the preview differs
        ' from real names only in those values.
        lblSampleTileName.Text = GetTilePath(cmbTileName.Text, "C:\maps", MapDescription, "Bing", 10, 13232, 11221, 5, 3, FirstCorner) & "." & SaveImageFormatExtension
    End Sub

    ''' <summary>
    ''' Checks every input and marks each problem on the error provider instead of stopping at the
    ''' first, so all problems show at once. Zero server or zoom flags would leave nothing to
    ''' download.
    ''' </summary>
    Private Function ValidateData() As Boolean
        errorProvider.ClearErrors()
        Dim bTmp As Boolean = True
        If IsDBNull(nmbLeftTopLat.Value) Then
            errorProvider.SetError(nmbLeftTopLat, "Please enter value")
            bTmp = False
        End If
        If IsDBNull(nmbLeftTopLng.Value) Then
            errorProvider.SetError(nmbLeftTopLng, "Please enter value")
            bTmp = False
        End If
        If IsDBNull(nmbRightBottomLat.Value) Then
            errorProvider.SetError(nmbRightBottomLat, "Please enter value")
            bTmp = False
        End If
        If IsDBNull(nmbRightBottomLng.Value) Then
            errorProvider.SetError(nmbRightBottomLng, "Please enter value")
            bTmp = False
        End If
        If txtPath.Text.Trim = "" Then
            errorProvider.SetError(btnBrowswFolder, "Please select folder")
            bTmp = False
        End If
        If flgServers.Value = 0 Then
            errorProvider.SetError(flgServers, "Please select server(s)")
            bTmp = False
        End If
        If flgZoomLevels.Value = 0 Then
            errorProvider.SetError(flgZoomLevels, "Please select zoom level(s)")
            bTmp = False
        End If
        Return bTmp
    End Function

    ''' <summary>
    ''' Builds one tile by drawing each overlay layer of the provider, in order, onto a new bitmap
    ''' of the projection's tile size. SourceOver blends each later layer over the earlier ones.
    ''' </summary>
    Private Function GetTileImage(p As GPoint, Zoom As Integer, MapType As GMapProvider) As Image
        Try
            Dim exception As Exception = Nothing
            Dim bmpOut As New Bitmap(CInt(MapType.Projection.TileSize.Width), CInt(MapType.Projection.TileSize.Height))

            Using g As Graphics = Graphics.FromImage(bmpOut)
                g.CompositingMode = CompositingMode.SourceOver
                Dim ovarlay As GMapProvider
                For Each ovarlay In MapType.Overlays
                    ' A failed fetch sets exception and counts one error. img may then be Nothing,
                    ' in which case the tile keeps only the layers drawn so far.
                    Dim img As WindowsFormsImage = CType(GMaps.Instance.GetImageFrom(ovarlay, p, Zoom, exception), WindowsFormsImage)
                    If Not exception Is Nothing Then
                        m_TotalDownloadErrors += 1
                        MyAppContext.HandleDebugException(exception)
                    End If
                    Using img
                        If Not img Is Nothing Then g.DrawImageUnscaled(img.Img, 0, 0)
                    End Using

                    ' For the OpenSeaMap type only the first overlay is drawn.
                    If Helpers.GmapMapProvider2UmdMapType(MapType) = Enums.MapTypeFlag.OpenSeaMap Then
                        Exit For
                    End If
                Next

            End Using

            Return bmpOut
        Catch ex As Exception
            m_TotalDownloadErrors += 1
            MyAppContext.HandleDebugException(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects the smallest X and Y in the first item and the largest in the last, as
    ''' ListGPointComparer orders them. For example, X 100 to 102 and Y 50 to 53 give a 3 by 4
    ''' matrix.
    ''' </summary>
    Private Function GetTileMatrixSize(pointslist As List(Of GPoint)) As System.Drawing.Size
        Return New Size(CInt(pointslist(pointslist.Count - 1).X - pointslist(0).X + 1), CInt(pointslist(pointslist.Count - 1).Y - pointslist(0).Y + 1))
    End Function

    ''' <summary>
    ''' The sorted list is column-major: all Y values of the first X, then those of the next X. With
    ''' a height of 4, cell (2, 1) is at index 2*4+1 = 9. This holds only when the list fills the
    ''' whole rectangle.
    ''' </summary>
    Private Function GetTilePoint(x As Integer, y As Integer, pointslist As List(Of GPoint)) As GPoint
        Dim MatrixSize As Size = GetTileMatrixSize(pointslist)
        Return pointslist(x * MatrixSize.Height + y)
    End Function

    ''' <summary>
    ''' Orders by X, then by Y when X is equal, which is the column-major order GetTilePoint indexes
    ''' into.
    ''' </summary>
    Private Shared Function ListGPointComparer(p1 As GPoint, p2 As GPoint) As Integer
        If p1.X < p2.X Then
            Return -1
        End If
        If p1.X > p2.X Then
            Return 1
        End If
        If p1.X = p2.X Then
            Return p1.Y.CompareTo(p2.Y)
        End If
    End Function

    ''' <summary>
    ''' Handles one zoom and provider. It walks the tile matrix in square blocks of
    ''' iLargeTileMultiplyer cells (single cells when larger tiles are off). For each tile it
    ''' fetches the image and, as the options say, saves it, draws it into the combined image and
    ''' into the block image, and adds a coordinates row. Each block image is saved after its block.
    ''' The combined image and the coordinates file are written after the whole matrix.
    ''' </summary>
    Private Sub DownloadMap(pointslist As List(Of GPoint), Zoom As Integer, MapType As GMapProvider)
        Dim MatrixSize As Size = GetTileMatrixSize(pointslist)

        Dim bmpMaxSizeImage As Bitmap = Nothing
        Dim bmpResult As Bitmap = Nothing
        Dim oGrMaaxSize As Graphics = Nothing
        Dim oGr As Graphics = Nothing
        Dim bCreateImage As Boolean = chkCombineTilesIntoLargeImage.Checked
        Dim bCreateBigTiles As Boolean = chkCombinetilesinlargertiles.Checked
        Dim bJustCacheTiles As Boolean = chkJustCacheTilesForOfflineUse.Checked
        Dim iLargeTileMultiplyer As Integer = 1
        ' The multiplier comes from the numeric editor. With larger tiles off it stays 1, so the
        ' loops below step one cell at a time.
        If bCreateBigTiles Then iLargeTileMultiplyer = nmbLargerTileSize.Value

        ' Tab-separated rows: one per tile, one per saved larger tile and one for the combined
        ' image. The text is written at the end only if that option is on and cache-only mode is
        ' off.
        Dim sbCoordinatesTextFile As New StringBuilder()
        'Table Header
        sbCoordinatesTextFile.Append("File") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("Lat_Top") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("Lng_Top") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("Lat_Bottom") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("Lng_Bottom") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("X") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("Y") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("GlobalX") : sbCoordinatesTextFile.Append(vbTab)
        sbCoordinatesTextFile.Append("GlobalY") : sbCoordinatesTextFile.Append(vbCrLf)

        ' sTmpImageDir ends up as the folder of the last tile name built. The larger tiles, the
        ' combined image and the coordinates file are all written there.
        Dim sTmpImageDir As String = txtPath.Text
        Dim sFileName As String = txtPath.Text
        Dim sTmp As String = "tilename"
        ' pLT and pRB collect the outer corners of the whole matrix for the combined image's world
        ' file. pLTLarge and pRBLarge hold those of the current block.
        Dim pLT As New PointLatLng, pRB As New PointLatLng
        Dim pLTLarge As New PointLatLng, pRBLarge As New PointLatLng

        ' Sorting puts the list in the column-major order that GetTilePoint's index arithmetic
        ' needs.
        pointslist.Sort(AddressOf ListGPointComparer)

        Dim iIndexX As Integer = 0, iIndexY As Integer = 0

        ' Worked example: a 5 by 3 matrix with multiplier 2 starts blocks at X 0, 2, 4 and Y 0, 2.
        ' The checks against the matrix size cut the blocks at X 4 and Y 2 down to the cells that
        ' exist.
        While iIndexX < MatrixSize.Width
            If BackgroundWorker1.CancellationPending Then Exit Sub
            iIndexY = 0
            While iIndexY < MatrixSize.Height

                If BackgroundWorker1.CancellationPending Then Exit Sub
                ' p is the block's first tile; its global X and Y go into the larger tile's
                ' coordinates row.
                Dim p As GPoint = GetTilePoint(iIndexX, iIndexY, pointslist)
                For iLargeCellX = 0 To iLargeTileMultiplyer - 1
                    Dim iPlusX As Integer = iIndexX + iLargeCellX
                    If iPlusX >= MatrixSize.Width Then Exit For
                    For iLargeCellY = 0 To iLargeTileMultiplyer - 1
                        Dim iPlusY As Integer = iIndexY + iLargeCellY
                        If iPlusY >= MatrixSize.Height Then Exit For
                        If BackgroundWorker1.CancellationPending Then Exit Sub
                        Try
                            Dim pTile As GPoint = GetTilePoint(iPlusX, iPlusY, pointslist)
                            Dim pLT_Tile As New PointLatLng(0, 0), pRB_Tile As New PointLatLng(0, 0)

                            Try
                                ' The tile's pixel origin, and the pixel one tile further right
                                ' and down, are converted to latitude/longitude. This gives the
                                ' tile's top-left and bottom-right corners.
                                Dim pixStart As GPoint = MapType.Projection.FromTileXYToPixel(pTile)
                                Dim pixEnd As New GPoint(pixStart.X + MapType.Projection.TileSize.Width, pixStart.Y + MapType.Projection.TileSize.Height)
                                pLT_Tile = MapType.Projection.FromPixelToLatLng(pixStart, Zoom)
                                pRB_Tile = MapType.Projection.FromPixelToLatLng(pixEnd, Zoom)

                                ' Only the matrix's first and last cells set the combined image's
                                ' corners.
                                If iPlusX = 0 And iPlusY = 0 Then pLT = pLT_Tile
                                If iPlusX = MatrixSize.Width - 1 And iPlusY = MatrixSize.Height - 1 Then pRB = pRB_Tile
                                If bCreateBigTiles Then
                                    ' These corners are taken at the first cell of the current
                                    ' block: its top left and the outer corner of the whole block,
                                    ' as large as the saved canvas also at the matrix's edges. They
                                    ' are used for the large tile's world file.
                                    If iLargeCellX = 0 And iLargeCellY = 0 Then
                                        pLTLarge = pLT_Tile
                                        pRBLarge = MapType.Projection.FromPixelToLatLng(New GPoint(pixStart.X + MapType.Projection.TileSize.Width * iLargeTileMultiplyer, pixStart.Y + MapType.Projection.TileSize.Height * iLargeTileMultiplyer), Zoom)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try


                            ' Projection errors above are ignored and leave the corners at (0, 0).
                            ' The name is still built from the pattern with the tile's global X/Y,
                            ' its cell in the matrix and its top-left corner.
                            sFileName = GetTilePath(cmbTileName.Text, txtPath.Text, MapDescription, Helpers.GmapMapProvider2UmdMapType(MapType).ToString("G"), Zoom, CInt(pTile.X), CInt(pTile.Y), iPlusX, iPlusY, pLT_Tile) & "." & SaveImageFormatExtension

                            ' The patterns use backslashes, so the folder and file name are split
                            ' at the last one. The separator is swapped for the platform's only
                            ' when saving.
                            sTmpImageDir = sFileName.Substring(0, sFileName.LastIndexOf("\"))
                            sTmp = sFileName.Substring(sFileName.LastIndexOf("\") + 1)

                            sbCoordinatesTextFile.Append(sTmp) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(pLT_Tile.Lat) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(pLT_Tile.Lng) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(pRB_Tile.Lat) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(pRB_Tile.Lng) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(iPlusX) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(iPlusY) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(pTile.X) : sbCoordinatesTextFile.Append(vbTab)
                            sbCoordinatesTextFile.Append(pTile.Y) : sbCoordinatesTextFile.Append(vbCrLf)

                            ' In cache-only mode the fetched tile is only counted and disposed,
                            ' skipping folders, files and combined images.
                            Dim bmpTile As Image = GetTileImage(pTile, Zoom, MapType)

                            If bJustCacheTiles Then
                                m_CurrentTile += 1
                                BackgroundWorker1.ReportProgress(m_CurrentTile / m_TotalTiles * 100, sFileName)
                                bmpTile.Dispose()
                                Continue For
                            End If

                            ' Patterns can put each description, server or zoom in its own
                            ' subfolder, so the tile's folder is created on demand.
                            If Not IO.Directory.Exists(sTmpImageDir) Then
                                Helpers.CreateSubFolders(sTmpImageDir)
                            End If

                            If Not bmpTile Is Nothing Then
                                ' The Using block disposes the tile after it has been saved and
                                ' drawn into both larger images.
                                Using bmpSmallTile As Image = bmpTile
                                    If chkSaveDownloadedTilesontheDisk.Checked Then
                                        ' An existing file is deleted first, so a rerun overwrites
                                        ' tiles that have the same name.
                                        If IO.File.Exists(sFileName) Then
                                            IO.File.Delete(sFileName)
                                        End If
                                        bmpTile.Save(sFileName.Replace("\", IO.Path.DirectorySeparatorChar), SaveImageFormat)
                                        If chkCreateEsriJgwFile.Checked Then
                                            CreateEsriWorldFile(sFileName, pLT_Tile, pRB_Tile, bmpTile.Size)
                                        End If

                                    End If

                                    If bCreateImage Then
                                        If bmpResult Is Nothing Then
                                            Try
                                                ' Allocated once per zoom and provider, at the first
                                                ' real tile's size times the matrix. For example, 40
                                                ' by 30 tiles of 256 pixels need a 10240 by 7680
                                                ' bitmap. If allocation fails, the user may continue
                                                ' with tiles only, which turns the combined image
                                                ' off for the rest of this call.
                                                bmpResult = New Bitmap(bmpTile.Size.Width * MatrixSize.Width, bmpTile.Size.Height * MatrixSize.Height)
                                                If Not bmpResult Is Nothing Then oGr = Graphics.FromImage(bmpResult)
                                            Catch ex As Exception
                                                MyAppContext.HandleDebugException(ex)
                                                If Not Helpers.ShowConfirm(String.Format("Selected area is too big to create complete (combines) map image ({0} tiles). Do you want to continue downloading map tiles only?", pointslist.Count), "Ultimate Maps Downloader") Then
                                                    Exit Sub
                                                End If
                                                bCreateImage = False
                                            End Try

                                        End If
                                        If Not oGr Is Nothing Then
                                            ' Each tile is placed at its matrix cell times the
                                            ' tile size.
                                            oGr.DrawImage(bmpTile, iPlusX * bmpTile.Size.Height, iPlusY * bmpTile.Size.Width, bmpTile.Size.Height, bmpTile.Size.Width)
                                        End If
                                    End If

                                    If bCreateBigTiles Then
                                        If bmpMaxSizeImage Is Nothing Then
                                            Try
                                                ' The block canvas always has the full block size,
                                                ' even when the block is cut at the matrix edge. It
                                                ' is freed after the block is saved and created
                                                ' again for the next block.
                                                bmpMaxSizeImage = New Bitmap(bmpTile.Size.Width * iLargeTileMultiplyer, bmpTile.Size.Height * iLargeTileMultiplyer)
                                                If Not bmpMaxSizeImage Is Nothing Then oGrMaaxSize = Graphics.FromImage(bmpMaxSizeImage)
                                            Catch ex As Exception
                                                MyAppContext.HandleDebugException(ex)
                                                If Not Helpers.ShowConfirm(String.Format("Selected large tile size is too big to create a combined large tile image ({0}x{0} tiles). Do you want to continue downloading map tiles only?", iLargeTileMultiplyer), "Ultimate Maps Downloader") Then
                                                    Exit Sub
                                                End If
                                                bCreateBigTiles = False
                                            End Try

                                        End If
                                        If Not oGrMaaxSize Is Nothing Then
                                            ' Inside the block, the tile goes to its cell offset
                                            ' within that block.
                                            oGrMaaxSize.DrawImage(bmpTile, iLargeCellX * bmpTile.Size.Height, iLargeCellY * bmpTile.Size.Width, bmpTile.Size.Height, bmpTile.Size.Width)
                                        End If

                                    End If

                                End Using

                            End If

                            m_CurrentTile += 1
                            BackgroundWorker1.ReportProgress(m_CurrentTile / m_TotalTiles * 100, sFileName)

                        Catch ex As Exception
                            ' Under a debugger the error propagates at once. Otherwise the user
                            ' chooses between going on with the next tile and rethrowing, which
                            ' ends the run through DoWork's handler.
                            If Debugger.IsAttached Then Throw
                            If Not Helpers.ShowConfirm(String.Format("Error downloading {0}: {1}. Do you want to continue with download?", sFileName, ex.Message), "Ultimate Maps Downloader") Then Throw
                        End Try
                    Next
                Next

                ' After each block, the larger tile is saved if any of its tiles reached the
                ' canvas. Its name carries the description, map type, zoom and two-digit block
                ' origin, for example _LargeTile_04x02.
                If Not bJustCacheTiles And bCreateBigTiles Then
                    If Not bmpMaxSizeImage Is Nothing Then
                        ' CType(2 ^ (Zoom - 1), Enums.ZoomLevels) turns the zoom back into its
                        ' flag member, so the name carries that member's name rather than the
                        ' number.
                        sFileName = sTmpImageDir & "\" & MapDescription & "_" & Helpers.GmapMapProvider2UmdMapType(MapType).ToString("G") & "_" & CType(2 ^ (Zoom - 1), Enums.ZoomLevels).ToString("G") & "_LargeTile_" & iIndexX.ToString("00") & "x" & iIndexY.ToString("00") & "." & SaveImageFormatExtension
                        If IO.File.Exists(sFileName) Then
                            IO.File.Delete(sFileName)
                        End If
                        bmpMaxSizeImage.Save(sFileName.Replace("\", IO.Path.DirectorySeparatorChar), SaveImageFormat)
                        If chkCreateEsriJgwFile.Checked Then
                            CreateEsriWorldFile(sFileName, pLTLarge, pRBLarge, bmpMaxSizeImage.Size)
                        End If
                        ' Setting the canvas to Nothing makes the next block allocate a fresh one.
                        oGrMaaxSize.Dispose() : bmpMaxSizeImage.Dispose() : bmpMaxSizeImage = Nothing
                        sbCoordinatesTextFile.Append(sFileName.Substring(sFileName.LastIndexOf("\") + 1))
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(pLTLarge.Lat)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(pLTLarge.Lng)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(pRBLarge.Lat)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(pRBLarge.Lng)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(iIndexX)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(iIndexY)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(p.X)
                        sbCoordinatesTextFile.Append(vbTab)
                        sbCoordinatesTextFile.Append(p.Y) : sbCoordinatesTextFile.Append(vbCrLf)
                    End If

                End If

                iIndexY += iLargeTileMultiplyer
            End While
            iIndexX += iLargeTileMultiplyer

        End While

        ' The combined image is saved once, after all cells, using the matrix's outer corners for
        ' its world file. Its coordinates row has 0 for the cell indices and the global X/Y.
        If Not bmpResult Is Nothing Then

            sFileName = sTmpImageDir & "\" & MapDescription & "_" & Helpers.GmapMapProvider2UmdMapType(MapType).ToString("G") & "_" & CType(2 ^ (Zoom - 1), Enums.ZoomLevels).ToString("G") & "." & SaveImageFormatExtension
            If IO.File.Exists(sFileName) Then
                IO.File.Delete(sFileName)
            End If
            bmpResult.Save(sFileName.Replace("\", IO.Path.DirectorySeparatorChar), SaveImageFormat)
            If chkCreateEsriJgwFile.Checked Then
                CreateEsriWorldFile(sFileName, pLT, pRB, bmpResult.Size)
            End If
            oGr.Dispose() : bmpResult.Dispose()
            sbCoordinatesTextFile.Append(sFileName.Substring(sFileName.LastIndexOf("\") + 1))
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(pLT.Lat)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(pLT.Lng)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(pRB.Lat)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(pRB.Lng)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(0)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(0)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(0)
            sbCoordinatesTextFile.Append(vbTab)
            sbCoordinatesTextFile.Append(0) : sbCoordinatesTextFile.Append(vbCrLf)
        End If

        ' The coordinates file goes into the last tile's folder and replaces any existing file
        ' with the same name.
        If Not bJustCacheTiles And chkCreateTxtFileWithTileCoordinates.Checked Then
            If IO.File.Exists(sTmpImageDir & "\" & "Coordinates_" & MapDescription & "_" & Helpers.GmapMapProvider2UmdMapType(MapType).ToString("G") & "_" & CType(2 ^ (Zoom - 1), Enums.ZoomLevels).ToString("G") & ".txt") Then
                IO.File.Delete(sTmpImageDir & "\" & "Coordinates_" & MapDescription & "_" & Helpers.GmapMapProvider2UmdMapType(MapType).ToString("G") & "_" & CType(2 ^ (Zoom - 1), Enums.ZoomLevels).ToString("G") & ".txt")
            End If
            IO.File.WriteAllText(sTmpImageDir & "\" & "Coordinates_" & MapDescription & "_" & Helpers.GmapMapProvider2UmdMapType(MapType).ToString("G") & "_" & CType(2 ^ (Zoom - 1), Enums.ZoomLevels).ToString("G") & ".txt", sbCoordinatesTextFile.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Writes the six-line world file next to an image: pixel width in degrees of longitude, two
    ''' zero rotation terms, pixel height in degrees of latitude, then the longitude and latitude of
    ''' the centre of the top-left pixel.
    ''' </summary>
    Private Sub CreateEsriWorldFile(ImageFileName As String, TopLeftMapLatLong As GMap.NET.PointLatLng, BottomRightLatLong As GMap.NET.PointLatLng, sz As Size)
        ' A dot is forced as the decimal separator, so the file reads the same whatever the
        ' current culture.
        Dim oNFI As New Globalization.NumberFormatInfo
        oNFI.NumberDecimalSeparator = "."
        ' Worked example: longitudes 20.0 to 20.1 and latitudes 10.0 to 9.9 on a 1000 by 1000
        ' image give 0.0001 and -0.0001, and the last two lines are 20.00005 and 9.99995. The Y
        ' size is negative because latitude falls toward the bottom.
        Dim dblCellX As Double = (BottomRightLatLong.Lng - TopLeftMapLatLong.Lng) / sz.Width
        Dim dblCellY As Double = (BottomRightLatLong.Lat - TopLeftMapLatLong.Lat) / sz.Height
        Dim sb As New StringBuilder
        sb.Append(dblCellX.ToString("0.0################", oNFI))
        sb.Append(vbCrLf)
        sb.Append(0.ToString("0.0################", oNFI))
        sb.Append(vbCrLf)
        sb.Append(0.ToString("0.0################", oNFI))
        sb.Append(vbCrLf)
        sb.Append(dblCellY.ToString("0.0################", oNFI))
        sb.Append(vbCrLf)
        sb.Append((TopLeftMapLatLong.Lng + dblCellX / 2).ToString("0.0################", oNFI))
        sb.Append(vbCrLf)
        sb.Append((TopLeftMapLatLong.Lat + dblCellY / 2).ToString("0.0################", oNFI))

        ' The image extension is replaced by a world-file extension chosen from the format
        ' dropdown. JPEG and any unlisted value get .jgw.
        Dim sTmp As String = ImageFileName.Substring(0, ImageFileName.LastIndexOf("."))

        Select Case CInt(ddlImageFormat.EditValue)
            Case Enums.ImageTypes.tiff
                sTmp &= ".tfw"
            Case Enums.ImageTypes.png
                sTmp &= ".pgw"
            Case Enums.ImageTypes.gif
                sTmp &= ".gfw"
            Case Enums.ImageTypes.bpm
                sTmp &= ".bpw"
            Case Else
                sTmp &= ".jgw"
        End Select

        If IO.File.Exists(sTmp) Then
            IO.File.Delete(sTmp)
        End If

        IO.File.WriteAllText(sTmp, sb.ToString)
    End Sub

#End Region

#Region "Tile Naming Pattern"

    ''' <summary>
    ''' Replaces each placeholder in the pattern with its value; unknown placeholders stay as
    ''' written. A trailing backslash on the path is trimmed because the patterns add their own. For
    ''' example, {Path}\{MapServer}_{Zoom}_{X}_{Y} with path C:\maps\, server S, zoom 10, X 13232
    ''' and Y 11221 gives C:\maps\S_10_13232_11221. Callers append the extension.
    ''' </summary>
    Private Function GetTilePath(Patern As String, Path As String, Description As String, MapServer As String, Zoom As Integer, X As Integer, Y As Integer, i As Integer, j As Integer, p As GMap.NET.PointLatLng) As String
        Dim sTmp As String = Patern
        sTmp = sTmp.Replace("{Path}", Path.TrimEnd("\"c))
        sTmp = sTmp.Replace("{Description}", Description)
        sTmp = sTmp.Replace("{MapServer}", MapServer)
        sTmp = sTmp.Replace("{Zoom}", Zoom)
        sTmp = sTmp.Replace("{X}", X)
        sTmp = sTmp.Replace("{Y}", Y)
        ' Numbers become text through implicit conversion, so latitude and longitude use the
        ' current culture's decimal separator.
        sTmp = sTmp.Replace("{Lat}", p.Lat)
        sTmp = sTmp.Replace("{Lng}", p.Lng)
        sTmp = sTmp.Replace("{i}", i)
        sTmp = sTmp.Replace("{j}", j)

        Return sTmp.Trim()
    End Function

    ''' <summary>
    ''' Offers five preset patterns. The saved pattern is then put into the text, and it may be a
    ''' custom pattern not in the list.
    ''' </summary>
    Private Sub FillTleNamePatterns()
        Dim items As DevExpress.XtraEditors.Controls.ComboBoxItemCollection = cmbTileName.Properties.Items
        items.Clear()
        Dim sTmp As String

        sTmp = "{Path}\{Description}\{MapServer}\Zoom_{Zoom}\Tile_{i}x{j}"
        items.Add(sTmp)

        sTmp = "{Path}\{Description}\{MapServer}\Zoom_{Zoom}\Tile_{X}x{Y}"
        items.Add(sTmp)

        sTmp = "{Path}\{Description}\{MapServer}\Tile_{X}_{Y}_{Zoom}"
        items.Add(sTmp)

        sTmp = "{Path}\{Description}\{MapServer}_{Zoom}\Tile_{Lat}_{Lng}"
        items.Add(sTmp)

        sTmp = "{Path}\{MapServer}_{Zoom}_{X}_{Y}"
        items.Add(sTmp)

        cmbTileName.Text = MyAppSettings.TileNamePattern
    End Sub


#End Region

End Class
