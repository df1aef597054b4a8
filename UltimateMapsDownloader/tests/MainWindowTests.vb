Imports System.Reflection
Imports System.Threading
Imports DevExpress.XtraBars

''' <summary>
''' The main window's jobs, from its ribbon and application menu, and the trial check at start
''' </summary>
<Collection("Program")>
Public Class MainWindowTests

    ''' <summary>
    ''' Read from MyAppForms.MainForm on each use, so every test works against whichever main form
    ''' that property holds at the time.
    ''' </summary>
    Private Shared ReadOnly Property Win As frmMain
        Get
            Return MyAppForms.MainForm
        End Get
    End Property

    Private Shared Function Maps() As List(Of frmMap)
        ' OfType keeps only frmMap children, so other MDI windows never change the counts the
        ' tests compare before and after a click.
        Return Ui.Run(Function() Win.MdiChildren.OfType(Of frmMap)().ToList())
    End Function

    ''' <summary>The tool strip item that shows the ribbon item in the main window</summary>
    Private Shared Function View(ByVal item As BarItem) As ToolStripItem
        ' Searches every ToolStrip under the main window for an item whose Name equals the
        ' BarItem's Name. First throws if no strip item carries that name, so a ribbon item with
        ' no tool strip item fails the test here.
        Return Ui.AllControls(Win).OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = item.Name)
    End Function

    ''' <summary>Opens the drop-down of a ribbon item as a click on it does; gives its entries</summary>
    Private Shared Function DropDown(ByVal item As BarItem) As ToolStripItemCollection
        ' DirectCast throws InvalidCastException when the found item has no drop-down, such as a
        ' plain button.
        Dim v = DirectCast(View(item), ToolStripDropDownItem)
        v.ShowDropDown()
        Return v.DropDownItems
    End Function

    ''' <summary>MyAppSettings' own reading and writing of an encrypted setting</summary>
    Private Shared Function Setting(ByVal name As String, ByVal ParamArray args As Object()) As Object
        ' The overload is chosen by the runtime types of the arguments. For example, ("DFR", True)
        ' looks for a method taking (String, Boolean). An argument of Nothing would make GetType
        ' throw.
        Dim types = args.Select(Function(a) a.GetType()).ToArray()
        ' Only non-public shared members of MyAppSettings are searched. When nothing matches,
        ' GetMethod returns Nothing and the Invoke call throws.
        Return GetType(MyAppSettings).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static, Nothing, types, Nothing).Invoke(Nothing, args)
    End Function

    <Fact>
    Public Sub ExpiredTrialWarnsShowsAboutAndEnds()
        Ui.Start()
        ' The first-run date stored at the start reads back as that time
        Assert.InRange((Date.Now - MyAppSettings.DateFirstRun).TotalHours, 0, 1)
        ' The stored first-run value is kept exactly as read, so the Finally block can write it
        ' back unchanged whatever the test does.
        Dim first = Setting("GetAppConfig", "DFR", True)
        ' Backdating by 16 days puts the first run one day past the 15-day trial that the message
        ' names. The date is written in the encrypted DFR setting in the same text format it is
        ' stored in.
        Setting("SetAppConfig", "DFR", Date.Now.AddDays(-16).ToString("yyyy-MM-dd HH:mm:ss"), True)
        ' The message count is taken before the second start, so only the messages shown by that
        ' start are checked.
        Dim n = Ui.Messages.Count, about = False
        Try
            ' Answers for the expiry message and the About window are set before the start that
            ' shows them. The About answer records that it ran and closes the window with OK,
            ' without registering.
            Ui.AnswerMessage(DialogResult.OK)
            Ui.Answer(Of frmAbout)(Sub(f)
                                       about = True
                                       f.btnOK.PerformClick()
                                   End Sub)
            ' Main runs on a thread of its own in a single-threaded apartment, as Windows Forms
            ' requires. The test thread can then wait for it with a 30-second timeout instead of
            ' being blocked by it.
            Dim start As New Thread(Sub() UltimateMapsDownloader.Main.Main())
            start.SetApartmentState(ApartmentState.STA)
            start.Start()
            ' About closed without registering: the start ends before any window runs
            Assert.True(start.Join(30000))
            Assert.Contains("15 days trial period has expired", Ui.MessagesSince(n))
            Assert.True(about)
        Finally
            ' Restores the first-run date even when an assertion fails, so later tests do not
            ' start with an expired trial.
            Setting("SetAppConfig", "DFR", first, True)
            ' the second start added the program's handlers again: take the copies away
            For Each h In {Tuple.Create(GetType(Application), "Idle", "OnApplicationIdle"), Tuple.Create(GetType(Application), "ApplicationExit", "OnApplicationExit"),
                           Tuple.Create(GetType(Application), "ThreadException", "OnApplicationThreadExceptin"), Tuple.Create(GetType(AppDomain), "UnhandledException", "OnCurrentDomainUnhandledException"),
                           Tuple.Create(GetType(TaskScheduler), "UnobservedTaskException", "MyUnobservedTaskException")}
                ' Each tuple gives the type that declares the event, the event name and the
                ' private shared handler in Main. Removing a delegate built on the same static
                ' method drops one added copy of that handler.
                Dim ev = h.Item1.GetEvent(h.Item2)
                ' AppDomain.UnhandledException is an instance event, so it is removed from the
                ' current domain. The other events are shared, and for them the target is Nothing.
                Dim target = If(h.Item1 Is GetType(AppDomain), AppDomain.CurrentDomain, Nothing)
                ev.RemoveEventHandler(target, [Delegate].CreateDelegate(ev.EventHandlerType, GetType(UltimateMapsDownloader.Main).GetMethod(h.Item3, BindingFlags.NonPublic Or BindingFlags.Static)))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NewMapOpensMapWindowAndStatusBarFollowsIt()
        ' The count before the click lets the test check that exactly one map window was added.
        Dim before = Maps().Count
        Ui.Click(Win.RibbonControl1, "NewMap")
        Dim map = Ui.Map()
        Try
            Assert.Equal(before + 1, Maps().Count)
            ' The new map's provider maps back to the configured default server, and the status
            ' bar names that server by its enum description.
            Assert.Equal(MyAppSettings.DefaultMapServer, Helpers.GmapMapProvider2UmdMapType(map.GMap1.MapProvider))
            Assert.Equal(AlreLor.ApplicationBuildingBlocks.EnumDescriptionAttribute.GetEnumDescription(MyAppSettings.DefaultMapServer), Win.lblMapServer.Caption)
            Assert.Equal("Zoom " & map.GMap1.Zoom, Win.lblZoomLevel.Caption)
            ' the mouse over the map shows where it is
            Dim p = Ui.Run(Function()
                               ' OnMouseMove is protected on Control, so it is called by
                               ' reflection to send a move to map pixel (40, 30). The expected
                               ' coordinates come from the map's own conversion of that same
                               ' pixel.
                               GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(map.GMap1, {New MouseEventArgs(MouseButtons.None, 0, 40, 30, 0)})
                               Return map.GMap1.FromLocalToLatLng(40, 30)
                           End Function)
            Assert.Equal(p.Lat.ToString(), Win.lblLat.Caption)
            Assert.Equal(p.Lng.ToString(), Win.lblLng.Caption)
            ' tiles loading run the working animation, which stops when they are in
            Assert.False(Ui.Run(Function()
                                    ' Read right after ReloadMap starts loading tiles, the flag
                                    ' must still be False. The wait that follows then needs it to
                                    ' turn True once loading ends.
                                    map.GMap1.ReloadMap()
                                    Return Win.AnimationWorkingStoped
                                End Function))
            Ui.WaitFor(Function() Win.AnimationWorkingStoped)
            ' the idle program shows its idle text
            MyAppContext.StatusBarText = "Working..."
            Ui.Pump()
            Assert.Equal(String.Format("Ultimate Maps Downloader. Copyright (C) 2009-{0} Contoso Software", Date.Today.Year), Win.lblStatusBarText.Caption)
        Finally
            ' The new map is closed even on failure, so window counts in later tests start from
            ' the same set of windows.
            Ui.Run(Sub() map.Close())
        End Try
    End Sub

    <Fact>
    Public Sub OpenMapProjectShowsItInANewMapWindow()
        Dim file = Path.Combine(Path.GetTempPath(), "umd-project-" & Guid.NewGuid().ToString("N") & ".xml")
        ' A minimal project: a current position at 47.5, 19.05, zoom 7, the OpenStreetMap server,
        ' and empty marker and route lists. Each of these values is checked on the opened map.
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""UTF-8""?><Map><CurrentPosition Lat=""47.5"" Lng=""19.05"" Zoom=""7"" MapServer=""OpenStreetMap"" /><Markers /><Routes /></Map>")
        Dim before = Maps().Count
        ' The file dialog's answer is set before the click that opens the dialog.
        Ui.AnswerFile(file)
        Ui.Click(Win.RibbonControl1, "Open Map Project")
        Dim map = Ui.Map()
        Try
            Assert.Equal(before + 1, Maps().Count)
            Assert.Equal(Enums.MapTypeFlag.OpenStreetMap, Helpers.GmapMapProvider2UmdMapType(map.GMap1.MapProvider))
            Assert.Equal(7, map.GMap1.Zoom)
            ' Latitude is compared to 3 decimal places, so a centre a few thousandths away from
            ' 47.5 still passes.
            Assert.Equal(47.5, map.GMap1.Position.Lat, 3)
        Finally
            Ui.Run(Sub() map.Close())
            ' The temporary file is deleted whatever the outcome. The GUID in its name keeps
            ' repeated runs from sharing one file.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsItsTextWithThisVersion()
        Dim text As String = Nothing, canRegister = False
        ' The answer copies what the asserts need out of the About window before closing it,
        ' because the asserts run only after the click returns.
        Ui.Answer(Of frmAbout)(Sub(f)
                                   text = f.RichTextBox1.Text
                                   canRegister = f.grpRegister.Enabled
                                   f.btnOK.PerformClick()
                               End Sub)
        Ui.Click(Win.RibbonControl1, "About")
        Assert.Contains("Ultimate Maps Downloader " & MyAppContext.ApplicationVersion, text)
        ' The text must show the running version and not the 3.0.7 string.
        Assert.DoesNotContain("3.0.7", text)
        Assert.True(canRegister)
    End Sub

    <Fact>
    Public Sub RegisterMarksEmptyFieldsAndRefusesOldAndWrongCodes()
        Dim emptyMarked = False, wrongMarked = False
        Dim n = Ui.Messages.Count
        ' The whole dialog session runs inside one answer. It submits with empty fields, then with
        ' a code the program treats as one for a previous version, then with a malformed code, and
        ' finally cancels.
        Ui.Answer(Of frmRegisterProduct)(Sub(f)
                                             f.btnOK.PerformClick()
                                             ' An empty error text means no mark, so each of the
                                             ' three fields must carry a non-empty error after the
                                             ' empty submit.
                                             emptyMarked = {f.txtOrderId, f.txtName, f.txtLicenseCode}.All(Function(c) f.errorProvider.GetError(c) <> "")
                                             f.txtOrderId.Text = "A-1"
                                             f.txtName.Text = "Tess Ter"
                                             f.txtLicenseCode.Text = "2807978"
                                             f.btnOK.PerformClick()
                                             f.txtLicenseCode.Text = "1234-5678"
                                             f.btnOK.PerformClick()
                                             wrongMarked = f.errorProvider.GetError(f.txtLicenseCode) <> ""
                                             f.btnCancel.PerformClick()
                                         End Sub)
        ' No answers the first message box the codes raise, and OK answers the second, in the
        ' order they appear.
        Ui.AnswerMessage(DialogResult.No)
        Ui.AnswerMessage(DialogResult.OK)
        Ui.Click(Win.RibbonControl1, "Register This Copy")
        Dim shown = Ui.MessagesSince(n)
        Assert.True(emptyMarked)
        Assert.Contains("Your code is for previous version", shown)
        Assert.Contains("Please enter valid license code", shown)
        Assert.True(wrongMarked)
        ' After Cancel the copy is still a trial: not registered, and the user name is the trial
        ' text.
        Assert.False(MyAppSettings.IsRegisteredProduct)
        Assert.Equal("TRIAL COPY", MyAppSettings.LicensedUserFullName)
    End Sub

    ''' <summary>The update file stubs/Services serves (it reads it on every request)</summary>
    Private Shared ReadOnly UpdateFile As String = If(Environment.GetEnvironmentVariable("UMD_UPDATE_FILE"),
        Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Services/bin/Debug/net48/data/pad_ultimate_maps_downloader.xml")))

    ''' <summary>
    ''' The cases show that versions are compared by numeric parts. 3.0.10 counts as newer than
    ''' 3.0.9 even though it sorts lower as text, while 2.5.10 counts as older. A major, minor or
    ''' patch rise each gets its own message.
    ''' </summary>
    <Theory>
    <InlineData("4.0.0", "New major update to version 4.0.0")>
    <InlineData("3.1.0", "New version 3.1.0 is available for download with some new features")>
    <InlineData("3.0.10", "New version 3.0.10 (bug fixes and UI tweaks)")>
    <InlineData("3.0.9", "No Updates Available")>
    <InlineData("2.5.10", "No Updates Available")>
    Public Sub CheckForUpdatesComparesThePublishedVersion(ByVal published As String, ByVal expected As String)
        ' The original text is kept so the Finally block can restore the served file whatever
        ' happens.
        Dim original = IO.File.ReadAllText(UpdateFile)
        ' Only the text ">3.0.9<" is replaced, so the version changes where it stands between
        ' tags. For example, the case 3.0.10 writes ">3.0.10<".
        IO.File.WriteAllText(UpdateFile, original.Replace(">3.0.9<", ">" & published & "<"))
        Try
            Dim n = Ui.Messages.Count
            ' a newer version asks to visit the web page: No
            Ui.AnswerMessage(If(expected.StartsWith("No"), DialogResult.OK, DialogResult.No))
            Ui.Click(Win.RibbonControl1, "Check for Updates")
            Assert.StartsWith(expected, Ui.MessagesSince(n))
        Finally
            IO.File.WriteAllText(UpdateFile, original)
        End Try
    End Sub

    <Fact>
    Public Sub WorkOfflineTogglesCacheOnlyAndBack()
        ' The same item is clicked twice, once to go offline and again in Finally to come back. A
        ' failed assertion therefore never leaves later tests on cache only.
        Ui.Click(Win.RibbonControl1, "Work Offline")
        Try
            Assert.True(MyAppSettings.WorkOffline)
            Assert.Equal(GMap.NET.AccessMode.CacheOnly, MyAppSettings.LoadMapImagesFrom)
            Assert.Equal(GMap.NET.AccessMode.CacheOnly, GMap.NET.GMaps.Instance.Mode)
        Finally
            Ui.Click(Win.RibbonControl1, "Work Offline")
        End Try
        Assert.False(MyAppSettings.WorkOffline)
        ' After toggling back, the GMap instance mode must return to ServerAndCache, not just the
        ' setting.
        Assert.Equal(GMap.NET.AccessMode.ServerAndCache, GMap.NET.GMaps.Instance.Mode)
    End Sub

    <Fact>
    Public Sub LocationServicesPanelShowsAndHides()
        ' Each click toggles the panel, so the second click must hide it again.
        Ui.Click(Win.RibbonControl1, "LocationServices")
        Assert.Equal(Docking.DockVisibility.Visible, Win.DockPanel1.Visibility)
        Ui.Click(Win.RibbonControl1, "LocationServices")
        Assert.Equal(Docking.DockVisibility.Hidden, Win.DockPanel1.Visibility)
    End Sub

    ''' <summary>Dark pixels of the bar item as its bar draws it (its art is a lighter grey)</summary>
    Private Shared Function DarkPixels(ByVal item As BarItem) As Integer
        Return Ui.Run(Function()
                          Dim v = View(item)
                          ' The item's whole owner strip is drawn into a bitmap of the strip's
                          ' size. Only pixels inside the item's own bounds are counted.
                          Using bmp As New Bitmap(v.Owner.Width, v.Owner.Height)
                              v.Owner.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
                              ' Brightness below 0.3 counts as dark. For example, an item 50 by 20
                              ' pixels has all 1000 of its pixels tested, and the dark ones are
                              ' summed column by column.
                              Return Aggregate x In Enumerable.Range(v.Bounds.Left, v.Bounds.Width) Into Sum(Enumerable.Range(v.Bounds.Top, v.Bounds.Height).Count(Function(y) bmp.GetPixel(x, y).GetBrightness() < 0.3))
                          End Using
                      End Function)
    End Function

    <Fact>
    Public Sub SkinPickedInGalleryIsAppliedAndKept()
        ' Both the saved style and the active skin are kept, because picking in the gallery
        ' changes both, and Finally restores both.
        Dim before = MyAppSettings.ApplicationStyle, skin = DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName
        Try
            ' The default skin keeps the system's look: captions in the ribbon and the status bar show
            Assert.InRange(DarkPixels(Win.btnRegister), 10, Integer.MaxValue)
            Assert.InRange(DarkPixels(Win.lblStatusBarText), 10, Integer.MaxValue)
            ' A fixed-width status item shows only what fits: a long latitude leaves the longitude as it was
            Ui.Run(Sub() Win.Staus_SetMouseLocation(New GMap.NET.PointLatLng(-2, -17.4)))
            Dim lng = DarkPixels(Win.lblLng)
            Ui.Run(Sub() Win.Staus_SetMouseLocation(New GMap.NET.PointLatLng(-22.268764091919123, -17.4)))
            ' An unchanged count shows that the long latitude was cut at its item's width instead
            ' of drawing over the longitude.
            Assert.Equal(lng, DarkPixels(Win.lblLng))
            Dim look = Ui.Run(Function() {Win.BackColor, Win.RibbonStatusBar1.BackColor})
            ' The gallery drop-down hosts one control. Its Coffee button is found by text and
            ' clicked as a user would click it.
            Ui.Run(Sub() Ui.AllControls(DropDown(Win.galSkins).OfType(Of ToolStripControlHost)().First().Control).OfType(Of Button)().First(Function(b) b.Text = "Coffee").PerformClick())
            ' The window and its bars take the skin's colours
            Dim skinned = Ui.Run(Function() {Win.BackColor, Win.RibbonStatusBar1.BackColor})
            Assert.NotEqual(look(0), skinned(0))
            Assert.NotEqual(look(1), skinned(1))
            Assert.Equal("Coffee", MyAppSettings.ApplicationStyle)
            Assert.Equal("Coffee", DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName)
        Finally
            MyAppSettings.ApplicationStyle = before
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = skin
        End Try
    End Sub

    ''' <summary>
    ''' Each web link makes the same browser call as opening a plain link does here (under this Mono
    ''' that call fails and the program shows its error; with a browser nothing is shown)
    ''' </summary>
    <Fact>
    Public Sub WebLinksOpenTheBrowser()
        Dim expected = ""
        Try
            ' A local address, so the outcome depends only on whether the system can start a
            ' browser. The exception's message, if any, is what the program is expected to show.
            Process.Start("http://127.0.0.1:9/")
        Catch ex As Exception
            expected = ex.Message
        End Try
        For Each link In {"Support Portal", "Knowledge Base", "Buy Now", "Facebook Share", "Linkedin Share", "Tweet"}
            Dim n = Ui.Messages.Count
            ' An answer is set only when an error message is expected, one for each link.
            If expected <> "" Then Ui.AnswerMessage(DialogResult.OK)
            Ui.Click(Win.RibbonControl1, link)
            ' The shown messages must equal the expected text exactly: the same error for every
            ' link, or nothing at all.
            Assert.Equal(expected, Ui.MessagesSince(n))
        Next
    End Sub

    <Fact>
    Public Sub CloseAllWindowsClosesEveryMapWindow()
        ' One more map makes at least two, so Close All is tested on more than one window.
        Ui.Click(Win.RibbonControl1, "NewMap")
        Assert.True(Maps().Count >= 2)
        ' The windows menu is the ribbon's first BarDockingMenuItem, and its entry is found by its
        ' text.
        Ui.Run(Sub() DropDown(Win.RibbonControl1.Items.OfType(Of BarDockingMenuItem)().First()).OfType(Of ToolStripItem)().First(Function(i) i.Text = "Close All Windows").PerformClick())
        Assert.Empty(Maps())
        ' a map window for the tests that follow
        Ui.Click(Win.RibbonControl1, "NewMap")
    End Sub

    <Fact>
    Public Sub ExitAsksFirstAndNoKeepsTheProgram()
        Dim n = Ui.Messages.Count
        ' No is the answer to the exit question, so the program must keep running.
        Ui.AnswerMessage(DialogResult.No)
        Ui.Click(Win.RibbonControl1, "Exit")
        Assert.Equal("Are you really sure that you want to exit this application?", Ui.MessagesSince(n))
        ' The window must be both visible and still among the open forms, which rules out its
        ' being hidden or closed.
        Assert.True(Ui.Run(Function() Win.Visible AndAlso Application.OpenForms.Cast(Of Form)().Contains(Win)))
    End Sub

End Class
