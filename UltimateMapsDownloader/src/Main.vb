Imports AlreLor.ApplicationBuildingBlocks
Imports System.Threading

Module Main

	Private c_StatusBarIdleText As String = String.Format("Ultimate Maps Downloader. Copyright (C) 2009-{0} Contoso Software", Date.Today.Year)
	''' <summary>
	''' Cleanup tasks that should be executed when the application is going to sleep
	''' </summary>
	Private Sub OnApplicationIdle(sender As Object, e As EventArgs)
		Try
			If Cursor.Current Is Cursors.WaitCursor Then
				Cursor.Current = Cursors.Default
			End If

			If MyAppForms.MainForm.lblStatusBarText.Caption <> c_StatusBarIdleText Then
				MyAppForms.MainForm.lblStatusBarText.Caption = c_StatusBarIdleText
				MyAppForms.MainForm.lblStatusBarText.ImageIndex = 0 'return to the original icon
			End If

		Catch
		End Try
	End Sub

	Private Sub OnApplicationExit(sender As Object, e As EventArgs)
	End Sub

	Private Sub OnApplicationThreadExceptin(sender As Object, e As ThreadExceptionEventArgs)
		MyAppContext.HandleException(e.Exception)
	End Sub

	Private Sub OnCurrentDomainUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
		MyAppContext.HandleException(CType(e.ExceptionObject, Exception))
	End Sub

	Private Sub MyUnobservedTaskException(sender As Object, e As UnobservedTaskExceptionEventArgs)
		MyAppContext.HandleException(e.Exception)
	End Sub

	<STAThread()> _
	Public Sub Main()
		Try
			' Add an event handler to do any necessary clean up when the application is about to
			'  go into an idle state.
			AddHandler Application.Idle, AddressOf OnApplicationIdle
			AddHandler Application.ApplicationExit, AddressOf OnApplicationExit
			AddHandler Application.ThreadException, AddressOf OnApplicationThreadExceptin
			AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnCurrentDomainUnhandledException
			AddHandler TaskScheduler.UnobservedTaskException, AddressOf MyUnobservedTaskException

			Control.CheckForIllegalCrossThreadCalls = False

			Application.EnableVisualStyles()
			SetApplicationStyle()

			'"pre-fetch" these marker icons (in separate threads) because we use them for reading tracks, test for null when using them
			Dim tReloadUmdMarkers = New Task(New Action(AddressOf UmdMarker.ReloadIconImages))
			tReloadUmdMarkers.Start()

			Dim tReloadFoursquareMarkers = New Task(New Action(AddressOf FoursquareMarker.ReloadIconImages))
			tReloadFoursquareMarkers.Start()

			Dim dtDateFirstRunvLatestVer = MyAppSettings.DateFirstRun
			'If application was just installed => display what's new info and splash screen
			If dtDateFirstRunvLatestVer.ToString("yyyy-MM-dd hh:mm") = Date.Now.ToString("yyyy-MM-dd hh:mm") Then
				CheckInstallCounter(dtDateFirstRunvLatestVer)

				With New frmAbout()
					.ShowDialog()
				End With
			Else
				If MyAppSettings.IsRegisteredProduct = False Then
					'if more than 15 days since installation => show trial period expired
					If Date.Now > MyAppSettings.DateFirstRun.AddDays(15) Then
						Helpers.ShowWarning("15 days trial period has expired. Please register your product to continue using it.", "Ultimate Maps Downloader") '<= this must not be translatable
						With New frmAbout()
							If .ShowDialog() <> DialogResult.OK Then
								'user pressed the close button => we must exit the application
								Exit Try
							End If
						End With
					End If
				End If
			End If

			'Call this to fill gmap.net map server list
			frmOptions.SetGlobalApplicationOptions()

			Application.Run(MyAppForms.MainForm)
		Catch ex As Exception
			MyAppContext.HandleException(ex)
		End Try
	End Sub

	Private Sub SetApplicationStyle()
		Try
			DevExpress.UserSkins.BonusSkins.Register()
			DevExpress.Skins.SkinManager.EnableFormSkins()
			DevExpress.Skins.SkinManager.EnableMdiFormSkins()

			If MyAppSettings.HolidaySkins AndAlso Debugger.IsAttached = False Then
				Dim fromDate As Date
				Dim toDate As Date
				Dim d As Date = Date.Now()

				'Christmas
				fromDate = New Date(If(d.Month = 1, d.Year - 1, d.Year), 12, 23)
				toDate = New Date(fromDate.Year + 1, 1, 7)
				If d >= fromDate AndAlso d <= toDate Then
					DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Xmas 2008 Blue"
					Exit Try
				End If

				'HALLOWEEN -  Pumpkin skin
				fromDate = New Date(d.Year, 10, 28)
				toDate = New Date(d.Year, 11, 1)
				If d >= fromDate AndAlso d <= toDate Then
					DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Pumpkin"
					Exit Try
				End If

				'VALENTINE
				fromDate = New Date(d.Year, 2, 13)
				toDate = New Date(d.Year, 2, 15)
				If d >= fromDate AndAlso d <= toDate Then
					DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Valentine"
					Exit Try
				End If

				'SUMMER 2008
				fromDate = New Date(d.Year, 6, 21)
				toDate = New Date(d.Year, 6, 26)
				If d >= fromDate AndAlso d <= toDate Then
					DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Summer 2008"
					Exit Try
				End If

				'Springtime
				fromDate = New Date(d.Year, 3, 20)
				toDate = New Date(d.Year, 3, 25)
				If d >= fromDate AndAlso d <= toDate Then
					DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = "Springtime"
					Exit Try
				End If

			End If
			DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = MyAppSettings.ApplicationStyle

		Catch ex As Exception
			MyAppSettings.ApplicationStyle = "Seven Classic"
			LogHelper.LogException(ex)
			MsgBox(ex.Message)
		End Try
	End Sub

	Private Sub CheckInstallCounter(dtDateFirstRunvLatestVer As Date)
		If Debugger.IsAttached Then
			Return
		End If

		If dtDateFirstRunvLatestVer.ToString("yyyy-MM-dd hh:mm") = Date.Now.ToString("yyyy-MM-dd hh:mm") Then
			Try
				Dim sInstallTrackerURL As String = "http://www.install-tracker.example/default.aspx?lng=2&installed_product=ultimate_maps_downloader_" & MyAppContext.ApplicationVersionMajor
				Dim wboInstallTracker As New System.Net.WebClient
				wboInstallTracker.DownloadStringAsync(New Uri(sInstallTrackerURL))

			Catch ex As Exception
				MyAppContext.HandleDebugException(ex)
			End Try
		End If
	End Sub
End Module
