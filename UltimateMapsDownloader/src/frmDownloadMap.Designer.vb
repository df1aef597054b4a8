<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDownloadMap
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDownloadMap))
        Me.nmbLeftTopLng = New DevExpress.XtraEditors.SpinEdit()
        Me.nmbLeftTopLat = New DevExpress.XtraEditors.SpinEdit()
        Me.grpLeftTop = New DevExpress.XtraEditors.GroupControl()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpRBot = New DevExpress.XtraEditors.GroupControl()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nmbRightBottomLng = New DevExpress.XtraEditors.SpinEdit()
        Me.nmbRightBottomLat = New DevExpress.XtraEditors.SpinEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPath = New DevExpress.XtraEditors.TextEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnBrowswFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.grpSave = New DevExpress.XtraEditors.GroupControl()
        Me.ddlImageFormat = New DevExpress.XtraEditors.LookUpEdit()
        Me.cmbTileName = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.nmbLargerTileSize = New DevExpress.XtraEditors.SpinEdit()
        Me.lblSampleTileName = New System.Windows.Forms.Label()
        Me.chkCreateEsriJgwFile = New UltimateMapsDownloader.ucToggleSwitch()
        Me.chkCreateTxtFileWithTileCoordinates = New UltimateMapsDownloader.ucToggleSwitch()
        Me.chkCombinetilesinlargertiles = New UltimateMapsDownloader.ucToggleSwitch()
        Me.chkSaveDownloadedTilesontheDisk = New UltimateMapsDownloader.ucToggleSwitch()
        Me.chkCombineTilesIntoLargeImage = New UltimateMapsDownloader.ucToggleSwitch()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblLargeTileSize = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnRun = New DevExpress.XtraEditors.SimpleButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.txtMapDescription = New DevExpress.XtraEditors.TextEdit()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkJustCacheTilesForOfflineUse = New UltimateMapsDownloader.ucToggleSwitch()
        Me.errorProvider = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        Me.prgrsBar = New DevExpress.XtraEditors.ProgressBarControl()
        Me.flgZoomLevels = New UltimateMapsDownloader.ucFlagsDx()
        Me.flgServers = New UltimateMapsDownloader.ucFlagsDx()
        Me.lblStatus = New DevExpress.XtraEditors.LabelControl()
        CType(Me.nmbLeftTopLng.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmbLeftTopLat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpLeftTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLeftTop.SuspendLayout()
        CType(Me.grpRBot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRBot.SuspendLayout()
        CType(Me.nmbRightBottomLng.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmbRightBottomLat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSave.SuspendLayout()
        CType(Me.ddlImageFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmbLargerTileSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMapDescription.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.prgrsBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nmbLeftTopLng
        '
        Me.nmbLeftTopLng.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbLeftTopLng.Location = New System.Drawing.Point(87, 56)
        Me.nmbLeftTopLng.Name = "nmbLeftTopLng"
        Me.nmbLeftTopLng.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbLeftTopLng.Properties.Mask.EditMask = "000.000###########"
        Me.nmbLeftTopLng.Size = New System.Drawing.Size(135, 20)
        Me.nmbLeftTopLng.TabIndex = 1
        '
        'nmbLeftTopLat
        '
        Me.nmbLeftTopLat.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbLeftTopLat.Location = New System.Drawing.Point(87, 19)
        Me.nmbLeftTopLat.Name = "nmbLeftTopLat"
        Me.nmbLeftTopLat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbLeftTopLat.Properties.Mask.EditMask = "000.000###########"
        Me.nmbLeftTopLat.Size = New System.Drawing.Size(135, 20)
        Me.nmbLeftTopLat.TabIndex = 0
        '
        'grpLeftTop
        '
        Me.grpLeftTop.Controls.Add(Me.Label2)
        Me.grpLeftTop.Controls.Add(Me.Label1)
        Me.grpLeftTop.Controls.Add(Me.nmbLeftTopLat)
        Me.grpLeftTop.Controls.Add(Me.nmbLeftTopLng)
        Me.grpLeftTop.Location = New System.Drawing.Point(12, 58)
        Me.grpLeftTop.Name = "grpLeftTop"
        Me.grpLeftTop.Size = New System.Drawing.Size(252, 97)
        Me.grpLeftTop.TabIndex = 2
        Me.grpLeftTop.Text = "Download area first corner"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Latitude"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Longitude"
        '
        'grpRBot
        '
        Me.grpRBot.Controls.Add(Me.Label3)
        Me.grpRBot.Controls.Add(Me.Label4)
        Me.grpRBot.Controls.Add(Me.nmbRightBottomLng)
        Me.grpRBot.Controls.Add(Me.nmbRightBottomLat)
        Me.grpRBot.Location = New System.Drawing.Point(12, 161)
        Me.grpRBot.Name = "grpRBot"
        Me.grpRBot.Size = New System.Drawing.Size(252, 97)
        Me.grpRBot.TabIndex = 3
        Me.grpRBot.Text = "Download area second corner"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Latitude"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Longitude"
        '
        'nmbRightBottomLng
        '
        Me.nmbRightBottomLng.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbRightBottomLng.Location = New System.Drawing.Point(87, 57)
        Me.nmbRightBottomLng.Name = "nmbRightBottomLng"
        Me.nmbRightBottomLng.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbRightBottomLng.Properties.Mask.EditMask = "000.000###########"
        Me.nmbRightBottomLng.Size = New System.Drawing.Size(135, 20)
        Me.nmbRightBottomLng.TabIndex = 2
        '
        'nmbRightBottomLat
        '
        Me.nmbRightBottomLat.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbRightBottomLat.Location = New System.Drawing.Point(87, 19)
        Me.nmbRightBottomLat.Name = "nmbRightBottomLat"
        Me.nmbRightBottomLat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbRightBottomLat.Properties.Mask.EditMask = "000.000###########"
        Me.nmbRightBottomLat.Size = New System.Drawing.Size(135, 20)
        Me.nmbRightBottomLat.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(282, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Please select server(s):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(22, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Image format:"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(99, 46)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(548, 21)
        Me.txtPath.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 49)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Path to save:"
        '
        'btnBrowswFolder
        '
        Me.btnBrowswFolder.ImageIndex = 2
        Me.btnBrowswFolder.ImageList = Me.ImageList1
        Me.btnBrowswFolder.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnBrowswFolder.Location = New System.Drawing.Point(653, 43)
        Me.btnBrowswFolder.Name = "btnBrowswFolder"
        Me.btnBrowswFolder.Size = New System.Drawing.Size(38, 23)
        Me.btnBrowswFolder.TabIndex = 2
        Me.btnBrowswFolder.ToolTip = "Browse for Folder"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Play.gif")
        Me.ImageList1.Images.SetKeyName(1, "Pause.gif")
        Me.ImageList1.Images.SetKeyName(2, "Actions_Open_16x16.png")
        '
        'grpSave
        '
        Me.grpSave.Controls.Add(Me.ddlImageFormat)
        Me.grpSave.Controls.Add(Me.cmbTileName)
        Me.grpSave.Controls.Add(Me.nmbLargerTileSize)
        Me.grpSave.Controls.Add(Me.lblSampleTileName)
        Me.grpSave.Controls.Add(Me.chkJustCacheTilesForOfflineUse)
        Me.grpSave.Controls.Add(Me.chkCreateEsriJgwFile)
        Me.grpSave.Controls.Add(Me.chkCreateTxtFileWithTileCoordinates)
        Me.grpSave.Controls.Add(Me.chkCombinetilesinlargertiles)
        Me.grpSave.Controls.Add(Me.txtPath)
        Me.grpSave.Controls.Add(Me.btnBrowswFolder)
        Me.grpSave.Controls.Add(Me.chkSaveDownloadedTilesontheDisk)
        Me.grpSave.Controls.Add(Me.chkCombineTilesIntoLargeImage)
        Me.grpSave.Controls.Add(Me.Label9)
        Me.grpSave.Controls.Add(Me.Label7)
        Me.grpSave.Controls.Add(Me.lblLargeTileSize)
        Me.grpSave.Controls.Add(Me.Label6)
        Me.grpSave.Location = New System.Drawing.Point(12, 331)
        Me.grpSave.Name = "grpSave"
        Me.grpSave.Size = New System.Drawing.Size(697, 240)
        Me.grpSave.TabIndex = 6
        Me.grpSave.Text = "Save"
        '
        'ddlImageFormat
        '
        Me.ddlImageFormat.Location = New System.Drawing.Point(99, 20)
        Me.ddlImageFormat.Name = "ddlImageFormat"
        Me.ddlImageFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ddlImageFormat.Size = New System.Drawing.Size(78, 20)
        Me.ddlImageFormat.TabIndex = 16
        '
        'cmbTileName
        '
        Me.cmbTileName.Location = New System.Drawing.Point(121, 73)
        Me.cmbTileName.Name = "cmbTileName"
        Me.cmbTileName.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.cmbTileName.Properties.AutoComplete = False
        Me.cmbTileName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTileName.Size = New System.Drawing.Size(397, 20)
        Me.cmbTileName.TabIndex = 15
        '
        'nmbLargerTileSize
        '
        Me.nmbLargerTileSize.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nmbLargerTileSize.Location = New System.Drawing.Point(360, 175)
        Me.nmbLargerTileSize.Name = "nmbLargerTileSize"
        Me.nmbLargerTileSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.nmbLargerTileSize.Properties.Mask.EditMask = "d"
        Me.nmbLargerTileSize.Size = New System.Drawing.Size(51, 20)
        Me.nmbLargerTileSize.TabIndex = 9
        '
        'lblSampleTileName
        '
        Me.lblSampleTileName.AutoSize = True
        Me.lblSampleTileName.Location = New System.Drawing.Point(118, 96)
        Me.lblSampleTileName.Name = "lblSampleTileName"
        Me.lblSampleTileName.Size = New System.Drawing.Size(94, 13)
        Me.lblSampleTileName.TabIndex = 13
        Me.lblSampleTileName.Text = "lblSampleTileName"
        '
        'chkCreateEsriJgwFile
        '
        Me.chkCreateEsriJgwFile.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateEsriJgwFile.Appearance.Options.UseBackColor = True
        Me.chkCreateEsriJgwFile.Caption = "Create ESRI World File (.jgw) for each downloaded tile/image"
        Me.chkCreateEsriJgwFile.Checked = True
        Me.chkCreateEsriJgwFile.Location = New System.Drawing.Point(9, 201)
        Me.chkCreateEsriJgwFile.Name = "chkCreateEsriJgwFile"
        Me.chkCreateEsriJgwFile.Size = New System.Drawing.Size(405, 30)
        Me.chkCreateEsriJgwFile.TabIndex = 7
        '
        'chkCreateTxtFileWithTileCoordinates
        '
        Me.chkCreateTxtFileWithTileCoordinates.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateTxtFileWithTileCoordinates.Appearance.Options.UseBackColor = True
        Me.chkCreateTxtFileWithTileCoordinates.Caption = "Create .txt file with LAT/LON coordinates of each tile"
        Me.chkCreateTxtFileWithTileCoordinates.Checked = True
        Me.chkCreateTxtFileWithTileCoordinates.Location = New System.Drawing.Point(326, 111)
        Me.chkCreateTxtFileWithTileCoordinates.Name = "chkCreateTxtFileWithTileCoordinates"
        Me.chkCreateTxtFileWithTileCoordinates.Size = New System.Drawing.Size(366, 30)
        Me.chkCreateTxtFileWithTileCoordinates.TabIndex = 6
        '
        'chkCombinetilesinlargertiles
        '
        Me.chkCombinetilesinlargertiles.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkCombinetilesinlargertiles.Appearance.Options.UseBackColor = True
        Me.chkCombinetilesinlargertiles.Caption = "Combine original tiles in larger tiles (choose size):"
        Me.chkCombinetilesinlargertiles.Checked = True
        Me.chkCombinetilesinlargertiles.Location = New System.Drawing.Point(9, 171)
        Me.chkCombinetilesinlargertiles.Name = "chkCombinetilesinlargertiles"
        Me.chkCombinetilesinlargertiles.Size = New System.Drawing.Size(365, 30)
        Me.chkCombinetilesinlargertiles.TabIndex = 8
        '
        'chkSaveDownloadedTilesontheDisk
        '
        Me.chkSaveDownloadedTilesontheDisk.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkSaveDownloadedTilesontheDisk.Appearance.Options.UseBackColor = True
        Me.chkSaveDownloadedTilesontheDisk.Caption = "Save downloaded tiles on the disk"
        Me.chkSaveDownloadedTilesontheDisk.Checked = True
        Me.chkSaveDownloadedTilesontheDisk.Location = New System.Drawing.Point(9, 141)
        Me.chkSaveDownloadedTilesontheDisk.Name = "chkSaveDownloadedTilesontheDisk"
        Me.chkSaveDownloadedTilesontheDisk.Size = New System.Drawing.Size(281, 30)
        Me.chkSaveDownloadedTilesontheDisk.TabIndex = 5
        '
        'chkCombineTilesIntoLargeImage
        '
        Me.chkCombineTilesIntoLargeImage.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkCombineTilesIntoLargeImage.Appearance.Options.UseBackColor = True
        Me.chkCombineTilesIntoLargeImage.Caption = "Combining all tiles in large map image"
        Me.chkCombineTilesIntoLargeImage.Checked = True
        Me.chkCombineTilesIntoLargeImage.Location = New System.Drawing.Point(9, 111)
        Me.chkCombineTilesIntoLargeImage.Name = "chkCombineTilesIntoLargeImage"
        Me.chkCombineTilesIntoLargeImage.Size = New System.Drawing.Size(302, 30)
        Me.chkCombineTilesIntoLargeImage.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(23, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(95, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Tile name pattern:"
        '
        'lblLargeTileSize
        '
        Me.lblLargeTileSize.AutoSize = True
        Me.lblLargeTileSize.Location = New System.Drawing.Point(420, 178)
        Me.lblLargeTileSize.Name = "lblLargeTileSize"
        Me.lblLargeTileSize.Size = New System.Drawing.Size(151, 13)
        Me.lblLargeTileSize.TabIndex = 8
        Me.lblLargeTileSize.Text = "Lager tile size: 512x512 pixels"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(561, 12)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Zoom level(s):"
        '
        'btnRun
        '
        Me.btnRun.ImageIndex = 0
        Me.btnRun.ImageList = Me.ImageList1
        Me.btnRun.Location = New System.Drawing.Point(599, 583)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(110, 23)
        Me.btnRun.TabIndex = 7
        Me.btnRun.Text = "Start Download"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(603, 629)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(106, 13)
        Me.LinkLabel1.TabIndex = 8
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.tilevendor.example"
        '
        'txtMapDescription
        '
        Me.txtMapDescription.Location = New System.Drawing.Point(12, 31)
        Me.txtMapDescription.Name = "txtMapDescription"
        Me.txtMapDescription.Size = New System.Drawing.Size(252, 20)
        Me.txtMapDescription.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(86, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Map description:"
        '
        'chkJustCacheTilesForOfflineUse
        '
        Me.chkJustCacheTilesForOfflineUse.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.chkJustCacheTilesForOfflineUse.Appearance.Options.UseBackColor = True
        Me.chkJustCacheTilesForOfflineUse.Caption = "Just cache tiles for offline use"
        Me.chkJustCacheTilesForOfflineUse.Checked = True
        Me.chkJustCacheTilesForOfflineUse.Location = New System.Drawing.Point(327, 138)
        Me.chkJustCacheTilesForOfflineUse.Name = "chkJustCacheTilesForOfflineUse"
        Me.chkJustCacheTilesForOfflineUse.Size = New System.Drawing.Size(265, 30)
        Me.chkJustCacheTilesForOfflineUse.TabIndex = 12
        '
        'errorProvider
        '
        Me.errorProvider.ContainerControl = Me
        '
        'prgrsBar
        '
        Me.prgrsBar.Location = New System.Drawing.Point(12, 583)
        Me.prgrsBar.Name = "prgrsBar"
        Me.prgrsBar.Size = New System.Drawing.Size(581, 23)
        Me.prgrsBar.TabIndex = 22
        '
        'flgZoomLevels
        '
        Me.flgZoomLevels.Localize = False
        Me.flgZoomLevels.Location = New System.Drawing.Point(559, 28)
        Me.flgZoomLevels.Name = "flgZoomLevels"
        Me.flgZoomLevels.Size = New System.Drawing.Size(150, 303)
        Me.flgZoomLevels.TabIndex = 13
        Me.flgZoomLevels.Value = 0
        '
        'flgServers
        '
        Me.flgServers.Localize = False
        Me.flgServers.Location = New System.Drawing.Point(285, 28)
        Me.flgServers.Name = "flgServers"
        Me.flgServers.Size = New System.Drawing.Size(245, 303)
        Me.flgServers.TabIndex = 2
        Me.flgServers.Value = 0
        '
        'lblStatus
        '
        Me.lblStatus.AutoEllipsis = True
        Me.lblStatus.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblStatus.Location = New System.Drawing.Point(12, 615)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(579, 13)
        Me.lblStatus.TabIndex = 23
        Me.lblStatus.Text = "lblStatus"
        '
        'frmDownloadMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(729, 651)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.prgrsBar)
        Me.Controls.Add(Me.flgZoomLevels)
        Me.Controls.Add(Me.flgServers)
        Me.Controls.Add(Me.txtMapDescription)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.grpSave)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.grpRBot)
        Me.Controls.Add(Me.grpLeftTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDownloadMap"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ultimate Maps Downloader"
        CType(Me.nmbLeftTopLng.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmbLeftTopLat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpLeftTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLeftTop.ResumeLayout(False)
        Me.grpLeftTop.PerformLayout()
        CType(Me.grpRBot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRBot.ResumeLayout(False)
        Me.grpRBot.PerformLayout()
        CType(Me.nmbRightBottomLng.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmbRightBottomLat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSave.ResumeLayout(False)
        Me.grpSave.PerformLayout()
        CType(Me.ddlImageFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmbLargerTileSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMapDescription.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.prgrsBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents flgServers As UltimateMapsDownloader.ucFlagsDx
    Friend WithEvents nmbLeftTopLng As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents nmbLeftTopLat As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents grpLeftTop As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nmbRightBottomLng As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents nmbRightBottomLat As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnBrowswFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpSave As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents flgZoomLevels As UltimateMapsDownloader.ucFlagsDx
    Friend WithEvents btnRun As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents grpRBot As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents txtMapDescription As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chkCombineTilesIntoLargeImage As UltimateMapsDownloader.ucToggleSwitch
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblSampleTileName As System.Windows.Forms.Label
    Friend WithEvents chkJustCacheTilesForOfflineUse As UltimateMapsDownloader.ucToggleSwitch
    Friend WithEvents chkCombinetilesinlargertiles As UltimateMapsDownloader.ucToggleSwitch
    Friend WithEvents chkSaveDownloadedTilesontheDisk As UltimateMapsDownloader.ucToggleSwitch
    Friend WithEvents nmbLargerTileSize As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents chkCreateEsriJgwFile As UltimateMapsDownloader.ucToggleSwitch
    Friend WithEvents chkCreateTxtFileWithTileCoordinates As UltimateMapsDownloader.ucToggleSwitch
    Friend WithEvents lblLargeTileSize As System.Windows.Forms.Label
    Friend WithEvents errorProvider As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents cmbTileName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ddlImageFormat As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents prgrsBar As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblStatus As DevExpress.XtraEditors.LabelControl

End Class
