<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMap
    Inherits System.Windows.Forms.Form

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
        Dim BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem12 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem13 As DevExpress.XtraBars.BarButtonItem
        Dim btnSaveCurrentLocation As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem16 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem17 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem18 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem19 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem20 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem22 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem23 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem24 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem25 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem26 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem27 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem28 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem29 As DevExpress.XtraBars.BarButtonItem
        Dim btnMeasure As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem31 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem32 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem33 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem34 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem35 As DevExpress.XtraBars.BarButtonItem
        Dim BarButtonItem36 As DevExpress.XtraBars.BarButtonItem
        Dim resources1 As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMap))
        Me.galFSquare = New DevExpress.XtraBars.Ribbon.GalleryDropDown(Me.components)
        Me.RibbonControl1 = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.btnMapType = New DevExpress.XtraBars.BarButtonItem()
        Me.galMapTypes = New DevExpress.XtraBars.Ribbon.GalleryDropDown(Me.components)
        Me.BarButtonItem11 = New DevExpress.XtraBars.BarButtonItem()
        Me.txtLat = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.txtLng = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.BarButtonItem15 = New DevExpress.XtraBars.BarButtonItem()
        Me.txtKeyWord = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.BarButtonItem21 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnAlwaysShowMarkerInfo = New DevExpress.XtraBars.BarButtonItem()
        Me.btnBrowseLocation = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.galPOI = New DevExpress.XtraBars.Ribbon.GalleryDropDown(Me.components)
        Me.BarButtonItem30 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem14 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.lstZoomLevels = New DevExpress.XtraBars.BarListItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup8 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup9 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup11 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BarEditItem2 = New DevExpress.XtraBars.BarEditItem()
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        Me.popmenuLocation = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.popMenuMarker = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.popMenuRoute = New DevExpress.XtraBars.PopupMenu(Me.components)
        BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem12 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem13 = New DevExpress.XtraBars.BarButtonItem()
        btnSaveCurrentLocation = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem16 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem17 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem18 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem19 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem20 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem22 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem23 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem24 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem25 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem26 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem27 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem28 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem29 = New DevExpress.XtraBars.BarButtonItem()
        btnMeasure = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem31 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem32 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem33 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem34 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem35 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem36 = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.galFSquare, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.galMapTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.galPOI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popmenuLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popMenuMarker, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popMenuRoute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarButtonItem2
        '
        BarButtonItem2.Caption = "Reload Map"
        BarButtonItem2.Glyph = My.Resources.Resources.refresh2_32x32
        BarButtonItem2.Id = 2
        BarButtonItem2.Name = "BarButtonItem2"
        BarButtonItem2.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem2.Tag = "Reload"
        '
        'BarButtonItem3
        '
        BarButtonItem3.Caption = "Save Map Project"
        BarButtonItem3.Glyph = My.Resources.Resources.save_32x32
        BarButtonItem3.Id = 3
        BarButtonItem3.Name = "BarButtonItem3"
        BarButtonItem3.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem3.Tag = "Save Map Project"
        '
        'BarButtonItem4
        '
        BarButtonItem4.Caption = "Download Selected Area"
        BarButtonItem4.Glyph = CType(resources1.GetObject("BarButtonItem4.Glyph"), System.Drawing.Image)
        BarButtonItem4.Id = 4
        BarButtonItem4.Name = "BarButtonItem4"
        BarButtonItem4.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem4.Tag = "Download Selected Area"
        '
        'BarButtonItem5
        '
        BarButtonItem5.Caption = "Save Current Map Image"
        BarButtonItem5.Glyph = My.Resources.Resources.exporttoimg_32x32
        BarButtonItem5.Id = 5
        BarButtonItem5.Name = "BarButtonItem5"
        BarButtonItem5.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem5.Tag = "Save Curren Map Image"
        '
        'BarButtonItem6
        '
        BarButtonItem6.Caption = "Zoom In"
        BarButtonItem6.Glyph = My.Resources.Resources.zoomin_16x16
        BarButtonItem6.Id = 6
        BarButtonItem6.LargeGlyph = My.Resources.Resources.zoomin_32x32
        BarButtonItem6.Name = "BarButtonItem6"
        BarButtonItem6.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem6.Tag = "ZoomIn"
        '
        'BarButtonItem8
        '
        BarButtonItem8.Caption = "Zoom Out"
        BarButtonItem8.Glyph = My.Resources.Resources.zoomout_16x16
        BarButtonItem8.Id = 8
        BarButtonItem8.LargeGlyph = My.Resources.Resources.zoomout_32x32
        BarButtonItem8.Name = "BarButtonItem8"
        BarButtonItem8.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem8.Tag = "ZoomOut"
        '
        'BarButtonItem9
        '
        BarButtonItem9.Caption = "Top Left (Northwest) Corner"
        BarButtonItem9.Glyph = My.Resources.Resources.BulbGrey1
        BarButtonItem9.Id = 9
        BarButtonItem9.Name = "BarButtonItem9"
        BarButtonItem9.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem9.Tag = "Set top left corner"
        '
        'BarButtonItem10
        '
        BarButtonItem10.Caption = "Bottom Right (Southeast) Corner"
        BarButtonItem10.Glyph = My.Resources.Resources.BulbWhite
        BarButtonItem10.Id = 10
        BarButtonItem10.Name = "BarButtonItem10"
        BarButtonItem10.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem10.Tag = "Set bottom right corner"
        '
        'BarButtonItem12
        '
        BarButtonItem12.Caption = "Clear Selected Area"
        BarButtonItem12.Glyph = My.Resources.Resources.clear_16x16
        BarButtonItem12.Id = 12
        BarButtonItem12.LargeGlyph = My.Resources.Resources.clear_32x32
        BarButtonItem12.Name = "BarButtonItem12"
        BarButtonItem12.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem12.Tag = "Clear Selected Area"
        '
        'BarButtonItem13
        '
        BarButtonItem13.Caption = "Home"
        BarButtonItem13.Glyph = My.Resources.Resources.home_32x32
        BarButtonItem13.Id = 13
        BarButtonItem13.Name = "BarButtonItem13"
        BarButtonItem13.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        BarButtonItem13.Tag = "GoToHome"
        '
        'btnSaveCurrentLocation
        '
        btnSaveCurrentLocation.Caption = "Save Current Location as Home"
        btnSaveCurrentLocation.Glyph = CType(resources1.GetObject("btnSaveCurrentLocation.Glyph"), System.Drawing.Image)
        btnSaveCurrentLocation.Id = 14
        btnSaveCurrentLocation.Name = "btnSaveCurrentLocation"
        btnSaveCurrentLocation.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        btnSaveCurrentLocation.Tag = "Set Current Lcation as Home"
        '
        'BarButtonItem16
        '
        BarButtonItem16.Caption = "Find"
        BarButtonItem16.Glyph = My.Resources.Resources.find_32x32
        BarButtonItem16.Id = 20
        BarButtonItem16.Name = "BarButtonItem16"
        BarButtonItem16.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        BarButtonItem16.Tag = "Find"
        '
        'BarButtonItem17
        '
        BarButtonItem17.Caption = "Current Location Info"
        BarButtonItem17.Glyph = My.Resources.Resources.info_32x32
        BarButtonItem17.Id = 21
        BarButtonItem17.Name = "BarButtonItem17"
        BarButtonItem17.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        BarButtonItem17.Tag = "Location info"
        '
        'BarButtonItem18
        '
        BarButtonItem18.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        BarButtonItem18.Caption = "Get Nearby Venues"
        BarButtonItem18.DropDownControl = Me.galFSquare
        BarButtonItem18.Glyph = My.Resources.Resources.foursquare_icon_36x36
        BarButtonItem18.Id = 22
        BarButtonItem18.Name = "BarButtonItem18"
        BarButtonItem18.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        BarButtonItem18.Tag = "FSQR_GetNearbyLocations"
        '
        'galFSquare
        '
        Me.galFSquare.Name = "galFSquare"
        Me.galFSquare.Ribbon = Me.RibbonControl1
        '
        'RibbonControl1
        '
        Me.RibbonControl1.ExpandCollapseItem.Id = 0
        Me.RibbonControl1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl1.ExpandCollapseItem, Me.btnMapType, BarButtonItem2, BarButtonItem3, BarButtonItem4, BarButtonItem5, BarButtonItem6, BarButtonItem8, BarButtonItem9, BarButtonItem10, Me.BarButtonItem11, BarButtonItem12, BarButtonItem13, btnSaveCurrentLocation, Me.txtLat, Me.txtLng, Me.BarButtonItem15, Me.txtKeyWord, BarButtonItem16, BarButtonItem17, BarButtonItem18, BarButtonItem19, BarButtonItem20, Me.BarButtonItem21, BarButtonItem22, BarButtonItem23, BarButtonItem24, BarButtonItem25, BarButtonItem26, BarButtonItem27, BarButtonItem28, BarButtonItem29, Me.btnAlwaysShowMarkerInfo, Me.btnBrowseLocation, Me.BarButtonItem1, Me.BarButtonItem30, Me.BarButtonItem14, Me.BarSubItem1, Me.lstZoomLevels, btnMeasure, BarButtonItem31, BarButtonItem32, BarButtonItem33, BarButtonItem34, BarButtonItem35, BarButtonItem36})
        Me.RibbonControl1.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl1.MaxItemId = 96
        Me.RibbonControl1.Name = "RibbonControl1"
        Me.RibbonControl1.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1, Me.RibbonPage2, Me.RibbonPage3})
        Me.RibbonControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3})
        Me.RibbonControl1.Size = New System.Drawing.Size(1068, 142)
        Me.RibbonControl1.Toolbar.ItemLinks.Add(Me.btnMapType)
        Me.RibbonControl1.Toolbar.ItemLinks.Add(BarButtonItem6, True)
        Me.RibbonControl1.Toolbar.ItemLinks.Add(Me.lstZoomLevels)
        Me.RibbonControl1.Toolbar.ItemLinks.Add(BarButtonItem8)
        '
        'btnMapType
        '
        Me.btnMapType.ActAsDropDown = True
        Me.btnMapType.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.btnMapType.Caption = "Map Type"
        Me.btnMapType.DropDownControl = Me.galMapTypes
        Me.btnMapType.Id = 1
        Me.btnMapType.Name = "btnMapType"
        Me.btnMapType.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        '
        'galMapTypes
        '
        Me.galMapTypes.Name = "galMapTypes"
        Me.galMapTypes.Ribbon = Me.RibbonControl1
        '
        'BarButtonItem11
        '
        Me.BarButtonItem11.Caption = "Center Selected Area"
        Me.BarButtonItem11.Glyph = My.Resources.Resources.zoom2_32x32
        Me.BarButtonItem11.Id = 11
        Me.BarButtonItem11.Name = "BarButtonItem11"
        Me.BarButtonItem11.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        Me.BarButtonItem11.Tag = "ZoomAndCenterArea"
        '
        'txtLat
        '
        Me.txtLat.Caption = "Lat:"
        Me.txtLat.Edit = Me.RepositoryItemTextEdit1
        Me.txtLat.Glyph = My.Resources.Resources.arrow_resize_090
        Me.txtLat.Id = 16
        Me.txtLat.Name = "txtLat"
        Me.txtLat.Width = 120
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'txtLng
        '
        Me.txtLng.Caption = "Lng:"
        Me.txtLng.Edit = Me.RepositoryItemTextEdit2
        Me.txtLng.Glyph = My.Resources.Resources.arrow_resize
        Me.txtLng.Id = 17
        Me.txtLng.LargeGlyph = My.Resources.Resources.viewonweb_32x32
        Me.txtLng.Name = "txtLng"
        Me.txtLng.Width = 120
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'BarButtonItem15
        '
        Me.BarButtonItem15.Caption = "Go!"
        Me.BarButtonItem15.Glyph = My.Resources.Resources.navigationbar_32x32
        Me.BarButtonItem15.Id = 18
        Me.BarButtonItem15.Name = "BarButtonItem15"
        Me.BarButtonItem15.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'txtKeyWord
        '
        Me.txtKeyWord.Caption = "Enter Keyword"
        Me.txtKeyWord.Edit = Me.RepositoryItemTextEdit3
        Me.txtKeyWord.Glyph = My.Resources.Resources.viewonweb_16x16
        Me.txtKeyWord.Id = 19
        Me.txtKeyWord.LargeGlyph = My.Resources.Resources.viewonweb_32x32
        Me.txtKeyWord.Name = "txtKeyWord"
        Me.txtKeyWord.Width = 150
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'BarButtonItem19
        '
        BarButtonItem19.Caption = "Get Nearby Tips"
        BarButtonItem19.Glyph = My.Resources.Resources.foursquare_icon_36x361
        BarButtonItem19.Id = 23
        BarButtonItem19.Name = "BarButtonItem19"
        BarButtonItem19.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem19.Tag = "FSQR_GetNearbyTips"
        '
        'BarButtonItem20
        '
        BarButtonItem20.Caption = "Clear Foursquare Markers"
        BarButtonItem20.Glyph = CType(resources1.GetObject("BarButtonItem20.Glyph"), System.Drawing.Image)
        BarButtonItem20.Id = 24
        BarButtonItem20.Name = "BarButtonItem20"
        BarButtonItem20.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem20.Tag = "Clear Foursquare Markers"
        '
        'BarButtonItem21
        '
        Me.BarButtonItem21.Caption = "Add Marker"
        Me.BarButtonItem21.Glyph = My.Resources.Resources.NeedleLeftYellow_2
        Me.BarButtonItem21.Id = 25
        Me.BarButtonItem21.Name = "BarButtonItem21"
        Me.BarButtonItem21.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        Me.BarButtonItem21.Tag = "Add marker"
        '
        'BarButtonItem22
        '
        BarButtonItem22.Caption = "Zoom and Center Markers"
        BarButtonItem22.Glyph = My.Resources.Resources.zoom2_32x32
        BarButtonItem22.Id = 26
        BarButtonItem22.Name = "BarButtonItem22"
        BarButtonItem22.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem22.Tag = "ZoomAndCenterMarkers"
        '
        'BarButtonItem23
        '
        BarButtonItem23.Caption = "Clear Markers"
        BarButtonItem23.Glyph = My.Resources.Resources.clear_16x16
        BarButtonItem23.Id = 27
        BarButtonItem23.LargeGlyph = My.Resources.Resources.clear_32x32
        BarButtonItem23.Name = "BarButtonItem23"
        BarButtonItem23.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem23.Tag = "Clear Markers"
        '
        'BarButtonItem24
        '
        BarButtonItem24.Caption = "Set Route Start"
        BarButtonItem24.Glyph = My.Resources.Resources.Flag2LeftRed
        BarButtonItem24.Id = 28
        BarButtonItem24.Name = "BarButtonItem24"
        BarButtonItem24.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem24.Tag = "Set route start"
        '
        'BarButtonItem25
        '
        BarButtonItem25.Caption = "Add Point to Route"
        BarButtonItem25.Glyph = My.Resources.Resources.Flag3RightBlue_2
        BarButtonItem25.Id = 29
        BarButtonItem25.Name = "BarButtonItem25"
        BarButtonItem25.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem25.Tag = "Add Point to Route"
        '
        'BarButtonItem26
        '
        BarButtonItem26.Caption = "Zoom and Center Routes"
        BarButtonItem26.Glyph = My.Resources.Resources.zoom2_32x32
        BarButtonItem26.Id = 30
        BarButtonItem26.Name = "BarButtonItem26"
        BarButtonItem26.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem26.Tag = "ZoomAndCenterRoutes"
        '
        'BarButtonItem27
        '
        BarButtonItem27.Caption = "Clear Routes"
        BarButtonItem27.Glyph = My.Resources.Resources.clear_16x16
        BarButtonItem27.Id = 31
        BarButtonItem27.LargeGlyph = My.Resources.Resources.clear_32x32
        BarButtonItem27.Name = "BarButtonItem27"
        BarButtonItem27.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem27.Tag = "Clear Route"
        '
        'BarButtonItem28
        '
        BarButtonItem28.Caption = "Import from GPX file"
        BarButtonItem28.Glyph = My.Resources.Resources.GPSDevice_Map
        BarButtonItem28.Id = 34
        BarButtonItem28.Name = "BarButtonItem28"
        BarButtonItem28.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem28.Tag = "Import from GPX file"
        '
        'BarButtonItem29
        '
        BarButtonItem29.Caption = "Export to GPX file"
        BarButtonItem29.Glyph = My.Resources.Resources.GPSDevice
        BarButtonItem29.Id = 35
        BarButtonItem29.Name = "BarButtonItem29"
        BarButtonItem29.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem29.Tag = "Export to GPX file"
        '
        'btnAlwaysShowMarkerInfo
        '
        Me.btnAlwaysShowMarkerInfo.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
        Me.btnAlwaysShowMarkerInfo.Caption = "Always Show Marker Info"
        Me.btnAlwaysShowMarkerInfo.Glyph = My.Resources.Resources.comment_32x32
        Me.btnAlwaysShowMarkerInfo.Id = 36
        Me.btnAlwaysShowMarkerInfo.Name = "btnAlwaysShowMarkerInfo"
        Me.btnAlwaysShowMarkerInfo.Tag = "Always Show Marker Info"
        '
        'btnBrowseLocation
        '
        Me.btnBrowseLocation.Caption = "View in Browser"
        Me.btnBrowseLocation.Glyph = My.Resources.Resources.viewonweb_32x32
        Me.btnBrowseLocation.Id = 37
        Me.btnBrowseLocation.Name = "btnBrowseLocation"
        Me.btnBrowseLocation.Tag = "Browse location"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.ActAsDropDown = True
        Me.BarButtonItem1.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.BarButtonItem1.Caption = "Add Place of Interest (POI)"
        Me.BarButtonItem1.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        Me.BarButtonItem1.DropDownControl = Me.galPOI
        Me.BarButtonItem1.Glyph = My.Resources.Resources.status_32x32
        Me.BarButtonItem1.Id = 39
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.BarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'galPOI
        '
        Me.galPOI.Gallery.ShowItemText = True
        Me.galPOI.Name = "galPOI"
        Me.galPOI.Ribbon = Me.RibbonControl1
        '
        'BarButtonItem30
        '
        Me.BarButtonItem30.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.BarButtonItem30.Caption = "Find Foursquare Venues"
        Me.BarButtonItem30.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        Me.BarButtonItem30.DropDownControl = Me.galFSquare
        Me.BarButtonItem30.Glyph = My.Resources.Resources.foursquare_icon_36x36
        Me.BarButtonItem30.Id = 40
        Me.BarButtonItem30.LargeGlyph = My.Resources.Resources.viewonweb_32x32
        Me.BarButtonItem30.Name = "BarButtonItem30"
        '
        'BarButtonItem14
        '
        Me.BarButtonItem14.Caption = "Zoom to This Location"
        Me.BarButtonItem14.Glyph = My.Resources.Resources.zoomin_32x32
        Me.BarButtonItem14.Id = 42
        Me.BarButtonItem14.Name = "BarButtonItem14"
        Me.BarButtonItem14.Tag = "Zoom to this location"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Foursquare"
        Me.BarSubItem1.Glyph = My.Resources.Resources.foursquare_icon_36x36
        Me.BarSubItem1.Id = 43
        Me.BarSubItem1.LargeGlyph = My.Resources.Resources.viewonweb_32x32
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem18), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem19), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem20, True)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'lstZoomLevels
        '
        Me.lstZoomLevels.Caption = "Zoom Level"
        Me.lstZoomLevels.Glyph = My.Resources.Resources.zoom_16x16
        Me.lstZoomLevels.Id = 45
        Me.lstZoomLevels.LargeGlyph = My.Resources.Resources.zoom_32x32
        Me.lstZoomLevels.Name = "lstZoomLevels"
        Me.lstZoomLevels.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        Me.lstZoomLevels.ShowChecks = True
        '
        'btnMeasure
        '
        btnMeasure.Caption = "Measure"
        btnMeasure.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        btnMeasure.Glyph = My.Resources.Resources.design_32x32
        btnMeasure.Id = 46
        btnMeasure.Name = "btnMeasure"
        btnMeasure.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        btnMeasure.Tag = "Measure"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup3, Me.RibbonPageGroup4, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Map"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnMapType)
        Me.RibbonPageGroup1.ItemLinks.Add(BarButtonItem2)
        Me.RibbonPageGroup1.ItemLinks.Add(btnMeasure)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Map Type"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(BarButtonItem6)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.lstZoomLevels)
        Me.RibbonPageGroup3.ItemLinks.Add(BarButtonItem8)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Zoom and Other Mapping Tools"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(BarButtonItem9)
        Me.RibbonPageGroup4.ItemLinks.Add(BarButtonItem10)
        Me.RibbonPageGroup4.ItemLinks.Add(BarButtonItem4, True)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem11, True)
        Me.RibbonPageGroup4.ItemLinks.Add(BarButtonItem12)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Download Area"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(BarButtonItem3)
        Me.RibbonPageGroup2.ItemLinks.Add(BarButtonItem5)
        Me.RibbonPageGroup2.ItemLinks.Add(BarButtonItem34)
        Me.RibbonPageGroup2.ItemLinks.Add(BarButtonItem35)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Save or Print Map"
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup5, Me.RibbonPageGroup6, Me.RibbonPageGroup7})
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "Location"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(BarButtonItem13)
        Me.RibbonPageGroup5.ItemLinks.Add(btnSaveCurrentLocation)
        Me.RibbonPageGroup5.ItemLinks.Add(BarButtonItem17, True)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.txtLat, True)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.txtLng)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem15)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Go to Location"
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.txtKeyWord)
        Me.RibbonPageGroup6.ItemLinks.Add(BarButtonItem16)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Find Location"
        '
        'RibbonPageGroup7
        '
        Me.RibbonPageGroup7.ItemLinks.Add(BarButtonItem18)
        Me.RibbonPageGroup7.ItemLinks.Add(BarButtonItem19)
        Me.RibbonPageGroup7.ItemLinks.Add(BarButtonItem20)
        Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
        Me.RibbonPageGroup7.Text = "Foursquare"
        '
        'RibbonPage3
        '
        Me.RibbonPage3.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup8, Me.RibbonPageGroup9, Me.RibbonPageGroup11})
        Me.RibbonPage3.Name = "RibbonPage3"
        Me.RibbonPage3.Text = "Markers and Routes"
        '
        'RibbonPageGroup8
        '
        Me.RibbonPageGroup8.ItemLinks.Add(Me.BarButtonItem21)
        Me.RibbonPageGroup8.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup8.ItemLinks.Add(BarButtonItem22)
        Me.RibbonPageGroup8.ItemLinks.Add(BarButtonItem23)
        Me.RibbonPageGroup8.Name = "RibbonPageGroup8"
        Me.RibbonPageGroup8.Text = "Markers"
        '
        'RibbonPageGroup9
        '
        Me.RibbonPageGroup9.ItemLinks.Add(BarButtonItem24)
        Me.RibbonPageGroup9.ItemLinks.Add(BarButtonItem25)
        Me.RibbonPageGroup9.ItemLinks.Add(BarButtonItem26, True)
        Me.RibbonPageGroup9.ItemLinks.Add(BarButtonItem27)
        Me.RibbonPageGroup9.Name = "RibbonPageGroup9"
        Me.RibbonPageGroup9.Text = "Routes"
        '
        'RibbonPageGroup11
        '
        Me.RibbonPageGroup11.ItemLinks.Add(BarButtonItem28)
        Me.RibbonPageGroup11.ItemLinks.Add(BarButtonItem29)
        Me.RibbonPageGroup11.Name = "RibbonPageGroup11"
        Me.RibbonPageGroup11.Text = "GPX"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources1.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Google32x32.png")
        Me.ImageList1.Images.SetKeyName(1, "yahoo32x32.png")
        Me.ImageList1.Images.SetKeyName(2, "osm_logo32x32.png")
        Me.ImageList1.Images.SetKeyName(3, "1376788161_bing.png")
        Me.ImageList1.Images.SetKeyName(4, "ArcGisIcon.jpg")
        '
        'BarEditItem2
        '
        Me.BarEditItem2.Caption = "Lng:"
        Me.BarEditItem2.Edit = Me.RepositoryItemTextEdit2
        Me.BarEditItem2.Id = 17
        Me.BarEditItem2.Name = "BarEditItem2"
        '
        'BarButtonItem7
        '
        Me.BarButtonItem7.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.BarButtonItem7.Caption = "Zoom Level"
        Me.BarButtonItem7.Id = 7
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'ToolTipController1
        '
        Me.ToolTipController1.Rounded = True
        Me.ToolTipController1.ShowBeak = True
        Me.ToolTipController1.ToolTipType = DevExpress.Utils.ToolTipType.SuperTip
        '
        'popmenuLocation
        '
        Me.popmenuLocation.ItemLinks.Add(BarButtonItem17)
        Me.popmenuLocation.ItemLinks.Add(BarButtonItem36)
        Me.popmenuLocation.ItemLinks.Add(Me.BarButtonItem14)
        Me.popmenuLocation.ItemLinks.Add(Me.BarButtonItem21, True)
        Me.popmenuLocation.ItemLinks.Add(Me.BarButtonItem1)
        Me.popmenuLocation.ItemLinks.Add(Me.BarSubItem1)
        Me.popmenuLocation.ItemLinks.Add(BarButtonItem24, True)
        Me.popmenuLocation.ItemLinks.Add(BarButtonItem25)
        Me.popmenuLocation.Name = "popmenuLocation"
        Me.popmenuLocation.Ribbon = Me.RibbonControl1
        '
        'popMenuMarker
        '
        Me.popMenuMarker.ItemLinks.Add(BarButtonItem31)
        Me.popMenuMarker.ItemLinks.Add(BarButtonItem25, True)
        Me.popMenuMarker.ItemLinks.Add(Me.BarSubItem1)
        Me.popMenuMarker.ItemLinks.Add(BarButtonItem32, True)
        Me.popMenuMarker.ItemLinks.Add(Me.btnAlwaysShowMarkerInfo, True)
        Me.popMenuMarker.ItemLinks.Add(BarButtonItem36)
        Me.popMenuMarker.ItemLinks.Add(Me.btnBrowseLocation, True)
        Me.popMenuMarker.Name = "popMenuMarker"
        Me.popMenuMarker.Ribbon = Me.RibbonControl1
        '
        'popMenuRoute
        '
        Me.popMenuRoute.ItemLinks.Add(Me.BarButtonItem21)
        Me.popMenuRoute.ItemLinks.Add(Me.BarButtonItem1)
        Me.popMenuRoute.ItemLinks.Add(Me.BarSubItem1)
        Me.popMenuRoute.ItemLinks.Add(BarButtonItem33, True)
        Me.popMenuRoute.Name = "popMenuRoute"
        Me.popMenuRoute.Ribbon = Me.RibbonControl1
        '
        'BarButtonItem31
        '
        BarButtonItem31.Caption = "Edit Marker"
        BarButtonItem31.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        BarButtonItem31.Glyph = My.Resources.Resources.tag_32x32
        BarButtonItem31.Id = 48
        BarButtonItem31.LargeGlyph = My.Resources.Resources.tag_32x32
        BarButtonItem31.Name = "BarButtonItem31"
        BarButtonItem31.Tag = "Edit Marker"
        '
        'BarButtonItem32
        '
        BarButtonItem32.Caption = "Remove Marker"
        BarButtonItem32.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        BarButtonItem32.Glyph = My.Resources.Resources.delete_32x32
        BarButtonItem32.Id = 49
        BarButtonItem32.Name = "BarButtonItem32"
        BarButtonItem32.Tag = "Remove Marker"
        '
        'BarButtonItem33
        '
        BarButtonItem33.Caption = "Remove Route"
        BarButtonItem33.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        BarButtonItem33.Glyph = My.Resources.Resources.delete_32x32
        BarButtonItem33.Id = 50
        BarButtonItem33.Name = "BarButtonItem33"
        BarButtonItem33.Tag = "Remove Route"
        '
        'BarButtonItem34
        '
        BarButtonItem34.Caption = "Print Preview"
        BarButtonItem34.Glyph = CType(resources1.GetObject("BarButtonItem34.Glyph"), System.Drawing.Image)
        BarButtonItem34.Id = 86
        BarButtonItem34.Name = "BarButtonItem34"
        BarButtonItem34.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem34.Tag = "Print"
        '
        'BarButtonItem35
        '
        BarButtonItem35.Caption = "Copy to Clipboard"
        BarButtonItem35.Glyph = CType(resources1.GetObject("BarButtonItem35.Glyph"), System.Drawing.Image)
        BarButtonItem35.Id = 87
        BarButtonItem35.Name = "BarButtonItem35"
        BarButtonItem35.RibbonStyle = CType(((DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large) _
            Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithoutText), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        BarButtonItem35.Tag = "Copy to Clipboard"
        '
        'BarButtonItem36
        '
        BarButtonItem36.Caption = "Copy Location Info to Clipboard"
        BarButtonItem36.CategoryGuid = New System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537")
        BarButtonItem36.Glyph = CType(resources1.GetObject("BarButtonItem36.Glyph"), System.Drawing.Image)
        BarButtonItem36.Id = 95
        BarButtonItem36.Name = "BarButtonItem36"
        BarButtonItem36.Tag = "Copy Location Info to Clipboard"
        '
        'frmMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1068, 663)
        Me.Controls.Add(Me.RibbonControl1)
        Me.Icon = CType(resources1.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMap"
        Me.Text = "Map"
        CType(Me.galFSquare, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.galMapTypes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.galPOI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popmenuLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popMenuMarker, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popMenuRoute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents RibbonControl1 As DevExpress.XtraBars.Ribbon.RibbonControl
    Friend WithEvents btnMapType As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem11 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents txtLat As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents txtLng As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents BarButtonItem15 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents txtKeyWord As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPage3 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents BarButtonItem21 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup7 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup8 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup9 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup11 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarEditItem2 As DevExpress.XtraBars.BarEditItem
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents galPOI As DevExpress.XtraBars.Ribbon.GalleryDropDown
    Friend WithEvents galMapTypes As DevExpress.XtraBars.Ribbon.GalleryDropDown
    Friend WithEvents BarButtonItem30 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents galFSquare As DevExpress.XtraBars.Ribbon.GalleryDropDown
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents popmenuLocation As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarButtonItem14 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents lstZoomLevels As DevExpress.XtraBars.BarListItem
    Friend WithEvents popMenuMarker As DevExpress.XtraBars.PopupMenu
    Friend WithEvents popMenuRoute As DevExpress.XtraBars.PopupMenu
    Friend WithEvents btnAlwaysShowMarkerInfo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnBrowseLocation As DevExpress.XtraBars.BarButtonItem

End Class
