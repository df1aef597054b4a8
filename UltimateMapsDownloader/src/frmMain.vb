' Main MDI window of the application: on load it clears the status-bar labels, shows a splash
' screen and hides the test button only when no debugger is attached, restores the offline and
' registration state from settings, and opens a first map window. A single ribbon click handler
' routes every item by its Tag or trimmed caption, either opening a web page or creating map
' windows and modal dialogs through two shared helpers. Map windows call back into the public
' Staus_ methods to fill the map server, zoom and coordinate labels. The offline toggle writes the
' tile access mode both to the settings and to the GMaps singleton.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSplashScreen
Imports GMap
Imports GMap.NET.WindowsForms
Imports GMap.NET
Imports GMap.NET.Internals
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Helpers
Imports DevExpress.Skins

Public Class frmMain

    ''' <summary>
    ''' Reads and writes the Stopped flag of the repository item behind aniWorking; the cast throws
    ''' InvalidCastException if that item's editor is not a RepositoryItemMarqueeProgressBar.
    ''' </summary>
    Public Property AnimationWorkingStoped As Boolean
        Get
            Return CType(aniWorking.Edit, DevExpress.XtraEditors.Repository.RepositoryItemMarqueeProgressBar).Stopped
        End Get
        Set(ByVal AnimatinoStoped As Boolean)
            CType(aniWorking.Edit, DevExpress.XtraEditors.Repository.RepositoryItemMarqueeProgressBar).Stopped = AnimatinoStoped
        End Set

    End Property

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Cleared so no designer text shows until a map window reports its position, server
            ' and zoom.
            Me.lblLat.Caption = ""
            Me.lblLng.Caption = ""
            Me.lblMapServer.Caption = ""
            Me.lblStatusBarText.Caption = "Starting..."
            Me.lblZoomLevel.Caption = ""

            ' Created before the splash screen, which is bound to this form as its parent.
            Dim MapForm As New frmMap

            ' With no debugger attached the splash screen appears and the test button is hidden;
            ' while debugging there is no splash and the test button stays visible.
            If Not System.Diagnostics.Debugger.IsAttached Then
                Dim splashManager = New SplashScreenManager(MapForm, GetType(UltimateMapsDownloader.frmSplashScreen), True, True)
                Me.btnTest.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

            Else
                Me.btnTest.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If

            Me.DockPanel1.Text = "Device Location Services"
            Me.AnimationWorkingStoped = True

            ' Restores the offline toggle from the stored setting.
            Me.btnWorkOffline.Down = MyAppSettings.WorkOffline()

            ' Only registered copies hide the registration group and the buy and register buttons;
            ' otherwise they keep their designer visibility.
            If MyAppSettings.IsRegisteredProduct() Then
                Me.grpRegistration.Visible = False
                Me.btnBuyNow.Visibility = BarItemVisibility.Never
                Me.btnRegister.Visibility = BarItemVisibility.Never
            End If

            ' The first map is opened as an MDI child before the skin gallery is filled.
            OpenForm(MapForm)

            ' Fills galSkins with the available skins; a click on one is handled by
            ' galSkins_GalleryItemClick, which stores the item's Tag.
            DevExpress.XtraBars.Helpers.SkinHelper.InitSkinGallery(Me.galSkins, True, True)

        Catch ex As Exception
            ' Any startup failure is passed to the shared handler instead of aborting the load.
            MyAppContext.HandleException(ex)
        End Try

    End Sub


    Private Sub RibbonControl1_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles RibbonControl1.ItemClick
        Try

            ' A Tag wins over the caption: an untagged item captioned " Exit " matches "Exit"
            ' after Trim, while a tagged item is matched only by its Tag text.
            Dim ItemTag As String = ""
            If Not e.Item.Tag Is Nothing Then
                ItemTag = e.Item.Tag.ToString()
            Else
                ItemTag = e.Item.Caption.Trim()
            End If

            ' The web-link cases return as soon as the page is started; every other case falls
            ' through to End Select and then leaves the Try.
            Select Case ItemTag
                Case "Test"
                    Return
                Case "AlreLor Web Site"
                    ' Process.Start with a URL hands it to the shell, which opens the default
                    ' browser.
                    System.Diagnostics.Process.Start("http://www.examplesoft.example/default.aspx?lng=2&using_product=maps_downloader")
                    Return
                Case "Support Portal"
                    System.Diagnostics.Process.Start("http://support.examplesoft.example/")
                    Return
                Case "Give Feedback"
                    System.Diagnostics.Process.Start("http://feedback.examplesoft.example/forums/153788-example-soft/category/45436-ultimate-maps-downloader")
                    Return

                Case "Knowledge Base"
                    System.Diagnostics.Process.Start("http://feedback.examplesoft.example/knowledgebase/topics/12765-ultimate-maps-downloader")
                    Return
                Case "Buy Now"
                    System.Diagnostics.Process.Start("https://www.regnow.com/softsell/nph-softsell.cgi?item=21805-8")
                    Return
                Case "Facebook Share"
                    System.Diagnostics.Process.Start("https://www.facebook.com/dialog/feed?app_id=YOUR_FACEBOOK_APP_ID&display=page&name=Ultimate%20Maps%20Downloader&link=http%3A%2F%2Fwww.examplesoft.example%2Fultimate_maps_downloader.aspx&redirect_uri=https://www.facebook.com&picture=http%3A%2F%2Fwww.examplesoft.example%2Fimages%2Fdownload%2F1b.jpg")
                    Return
                Case "Linkedin Share"
                    System.Diagnostics.Process.Start("http://www.linkedin.com/shareArticle?mini=true&url=http://www.examplesoft.example/ultimate_maps_downloader.aspx&title=Ultimate%20Maps%20Downloader&summary=Awesome%20mapping%20software%20http://goo.gl/RjSlm")
                    Return
                Case "Tweet"
                    System.Diagnostics.Process.Start("http://twitter.com/home?status=Check%20this%20awesome%20mapping%20software%20Ultimate%20Maps%20Downloader%20http://goo.gl/RjSlm")
                    Return

                Case "Open Map Project"
                    Dim open As New OpenFileDialog()
                    open.Filter = "Ultimate Maps Downloader XML File (*.xml)|*.xml|All files (*.*)|*.*"
                    ' Only on OK is a new map window created; OpenForm shows it first, so
                    ' LoadProject runs on a window that is already an MDI child.
                    If open.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Dim MapForm As New frmMap()
                        Me.OpenForm(MapForm)
                        MapForm.LoadProject(open.FileName)
                    End If
                Case "NewMap"
                    Dim MapForm As New frmMap()
                    Me.OpenForm(MapForm)

                Case "Settings"
                    Me.OpenDialogForm(New frmOptions())
                Case "About"
                    Me.OpenDialogForm(New frmAbout)
                Case "CloseAllWindows"
                    Dim ChildForm As Form
                    ' MdiChildren returns an array, so closing each form does not alter the
                    ' collection being looped over.
                    For Each ChildForm In MdiChildren
                        ChildForm.Close()
                    Next
                Case "Register This Copy"
                    Me.OpenDialogForm(New frmRegisterProduct())
                Case "Buy Now"
                    System.Diagnostics.Process.Start("https://www.regnow.com/softsell/nph-softsell.cgi?item=21805-8")
                Case "AlreLor Web"
                    System.Diagnostics.Process.Start("http://www.examplesoft.example/default.aspx?lng=2&using_product=maps_downloader")
                Case "Exit"
                    ' The application exits only after the user confirms.
                    If Helpers.ShowConfirm("Are you really sure that you want to exit this application?", "Ultimate Maps Downloader") Then
                        Application.Exit()
                    End If
                Case "LocationServices"
                    ' Acts as a toggle: a hidden or auto-hidden panel is shown, and a docked or
                    ' floating visible panel is hidden.
                    If Me.DockPanel1.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Hidden Or Me.DockPanel1.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide Then
                        Me.DockPanel1.Show()
                    Else
                        Me.DockPanel1.Hide()
                    End If
                Case "Check for Updates"
                    MyAppContext.CheckforUpdates()
            End Select

        Catch ex As Exception
            MyAppContext.HandleException(ex)
        End Try
    End Sub

    Private Sub btnWorkOffline_DownChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnWorkOffline.DownChanged
        ' Down means CacheOnly, so tiles come only from the local cache; up means ServerAndCache.
        If Me.btnWorkOffline.Down Then
            MyAppSettings.LoadMapImagesFrom = AccessMode.CacheOnly
        Else
            MyAppSettings.LoadMapImagesFrom = AccessMode.ServerAndCache
        End If
        ' Pushed to the GMaps singleton so the map engine uses the new mode at once, and
        ' WorkOffline is stored so the next load restores the button.
        GMaps.Instance.Mode = MyAppSettings.LoadMapImagesFrom()

        MyAppSettings.WorkOffline = Me.btnWorkOffline.Down
    End Sub

    Private Sub xtraTabbedMdiManager1_SelectedPageChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' When the active MDI child is a map window, selects the first page merged into the main
        ' ribbon.
        If TypeOf Me.DocumentManager1.MdiParent.ActiveMdiChild Is frmMap Then
            Me.RibbonControl1.SelectedPage = Me.RibbonControl1.MergedPages(0)
        End If
    End Sub

    Private Sub galSkins_GalleryItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs) Handles galSkins.GalleryItemClick
        Try
            ' The clicked item's Tag becomes the stored style; a failure is reported as a warning
            ' only.
            MyAppSettings.ApplicationStyle = e.Item.Tag
        Catch ex As Exception
            MyAppContext.HandleWarningException(ex)
        End Try
    End Sub

#Region "   Tools for opening forms    "

    ''' <summary>
    ''' Only a hidden form gets the status text, icon and MDI parent before being shown; a form that
    ''' is already visible just gets focus.
    ''' </summary>
    Public Sub OpenForm(ByRef frm As Form)
        If frm.Visible = False Then
            MyAppContext.StatusBarText = "Loading form '" + frm.Text + "'..."
            ' The icon is built from the Earth_Download resource at 16×16 pixels.
            frm.Icon = New Drawing.Icon(My.Resources.Earth_Download, New Size(16, 16))
            frm.MdiParent = Me
            frm.Show()
        Else
            frm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shows frm as a fixed, centered modal dialog owned by this window and hidden from the
    ''' taskbar.
    ''' </summary>
    Private Function OpenDialogForm(ByRef frm As Form) As System.Windows.Forms.DialogResult
        MyAppContext.StatusBarText = "Loading form '" + frm.Text + "'..."
        frm.Owner = Me
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.StartPosition = FormStartPosition.CenterScreen
        frm.MinimizeBox = False
        frm.MaximizeBox = False
        frm.ShowInTaskbar = False
        ' The result is taken before Dispose, so it can still be returned while callers must not
        ' reuse frm afterwards.
        OpenDialogForm = frm.ShowDialog()
        frm.Dispose()
    End Function

#End Region


#Region " Map Server Methods "

    ''' <summary>
    ''' Maps each provider family to an index in imgList: Google 3, the open map family and
    ''' Wikimapia 4, Bing 5, Yahoo 6, ArcGIS 7.
    ''' </summary>
    Public Function GetMapServerImage(ByVal MapType As Enums.MapTypeFlag) As Drawing.Image

        Select Case MapType
            Case Enums.MapTypeFlag.GoogleHybrid, Enums.MapTypeFlag.GoogleMap, Enums.MapTypeFlag.GoogleSatellite, Enums.MapTypeFlag.GoogleTerrain
                Return imgList.Images(3)
            Case Enums.MapTypeFlag.YahooHybrid, Enums.MapTypeFlag.YahooMap, Enums.MapTypeFlag.YahooSatellite
                Return imgList.Images(6)
            Case Enums.MapTypeFlag.OpenStreetMap, Enums.MapTypeFlag.OpenCycleMap, Enums.MapTypeFlag.OpenCycleTransportMap, Enums.MapTypeFlag.OpenCycleLandscapeMap, Enums.MapTypeFlag.OpenSeaMap, Enums.MapTypeFlag.Wikimapia
                Return imgList.Images(4)
            Case Enums.MapTypeFlag.BingHybrid, Enums.MapTypeFlag.BingMap, Enums.MapTypeFlag.BingSatellite, Enums.MapTypeFlag.BingLondon, Enums.MapTypeFlag.BingOrdnance
                Return imgList.Images(5)
            Case Enums.MapTypeFlag.ArcGIS_Map, Enums.MapTypeFlag.ArcGIS_Satellite, Enums.MapTypeFlag.ArcGIS_Terrain, Enums.MapTypeFlag.ArcGIS_Topo
                Return imgList.Images(7)
        End Select
        ' Any other map type gets Nothing, which leaves the server label without a glyph.
        Return Nothing
    End Function

    Public Sub Staus_SetMapServer(ByVal MapType As Enums.MapTypeFlag)
        ' The caption comes from the enum's description attribute and the glyph from
        ' GetMapServerImage, so both always match the same map type.
        Me.lblMapServer.Caption = EnumDescriptionAttribute.GetEnumDescription(MapType)
        Me.lblMapServer.Glyph = GetMapServerImage(MapType)
    End Sub

    Public Sub Staus_SetZoomLevel(ByVal Zoom As Integer)
        ' "#0" always prints at least one digit: 7 gives "Zoom 7" and 0 gives "Zoom 0".
        Me.lblZoomLevel.Caption = String.Format("Zoom {0:#0}", Zoom)
    End Sub

    Public Sub Staus_SetMouseLocation(ByVal Location As PointLatLng)

        ' Coordinates use the current culture; a latitude beyond ±85 blanks its label, so 86.2
        ' shows nothing while 40.5 shows "40.5", or "40,5" in comma cultures.
        If Math.Abs(Location.Lat) <= 85 Then
            Me.lblLat.Caption = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0}", Location.Lat)
        Else
            Me.lblLat.Caption = ""
        End If


        ' A longitude outside ±180 blanks its label in the same way; -120.5 is shown, -181 leaves
        ' the label empty.
        If Math.Abs(Location.Lng) <= 180 Then
            Me.lblLng.Caption = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0}", Location.Lng)
        Else
            Me.lblLng.Caption = ""
        End If


    End Sub

#End Region

End Class
