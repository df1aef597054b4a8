' Holds application-wide shared services: a fixed version number, a status bar setter, exception
' and log reporting, and an update check. Every member is Shared, so callers use the class without
' creating an instance. The status bar setter and the dialogs reach the UI through
' MyAppForms.MainForm, which creates the main form on first use. The update check downloads an XML
' file and compares the version in it with the three version parts declared here.
Imports AlreLor.ApplicationBuildingBlocks

Public Class MyAppContext

    ''' <summary>
    ''' Shared configuration manager slot that starts as Nothing; nothing in this class assigns or
    ''' reads it.
    ''' </summary>
    Public Shared m_ConfigurationMenager As AlreLor.ApplicationBuildingBlocks.Configuration.ConfigurationMenager = Nothing

#Region "Versioning"
    Public Shared ReadOnly Property ApplicationVersionMajor() As Integer
        Get
            Return 3
        End Get
    End Property

    Public Shared ReadOnly Property ApplicationVersionMinor() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Shared ReadOnly Property ApplicationVersionPatch() As Integer
        Get
            Return 9
        End Get
    End Property

    Public Shared ReadOnly Property ApplicationVersion() As String
        Get
            ' Joins the parts as major.minor.patch, which gives "3.0.9" with the current values.
            Return (String.Format("{0}.{1}.{2}", ApplicationVersionMajor, ApplicationVersionMinor, ApplicationVersionPatch))
        End Get
    End Property
#End Region

    Public Shared WriteOnly Property StatusBarText As String
        Set(value As String)
            ' Reading MainForm here creates the main form if it does not exist yet.
            MyAppForms.MainForm.lblStatusBarText.Caption = value
            MyAppForms.MainForm.lblStatusBarText.ImageIndex = 1
            ' Pumps pending window messages so the new text is painted even if the caller keeps
            ' the UI thread busy right afterwards.
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
        End Set
    End Property

#Region "Error Handling"
    ''' <summary>
    ''' Logs first, then shows an error dialog. The dialog holds the full exception text (type,
    ''' message, stack trace) while a debugger is attached, and only the message otherwise. If
    ''' logging or the dialog throws, a plain message box with the full text is shown instead, so
    ''' the error still reaches the user.
    ''' </summary>
    Public Shared Sub HandleException(ByRef exc As Exception)
        Try
            LogHelper.LogException(exc)
            Dim errmsg As String = ""

            'If debugging enabled
            If System.Diagnostics.Debugger.IsAttached Then
                errmsg = exc.ToString()
            Else
                errmsg = exc.Message
            End If

            Helpers.ShowError(errmsg, "An error has occurred (Ultimate Maps Downloader)")
        Catch
            ' Something very bad has happened..
            MsgBox(exc.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as HandleException, but logs at warning level and shows a warning
    ''' dialog.
    ''' </summary>
    Public Shared Sub HandleWarningException(ByRef exc As Exception)
        Try
            LogHelper.Log.Warn(exc)
            Dim errmsg As String = ""

            'If debugging enabled
            If System.Diagnostics.Debugger.IsAttached Then
                errmsg = exc.ToString()
            Else
                errmsg = exc.Message
            End If

            Helpers.ShowWarning(errmsg, "Ultimate Maps Downloader")
        Catch
            ' Something very bad has happened..
            MsgBox(exc.ToString())
        End Try
    End Sub

#Region "Debugging"
    Public Shared Sub HandleDebugException(ByRef exc As Exception)
        ' The exception is logged before the Try, so a logging failure here reaches the caller.
        LogHelper.Log.Debug(exc)

        Try
            ' Without an attached debugger the exception is only logged and the user sees nothing.
            If (Not Debugger.IsAttached) Then
                Return
            End If

            Dim errmsg As String = ""

            'If debugging enabled
            If System.Diagnostics.Debugger.IsAttached Then
                errmsg = exc.ToString()
            Else
                errmsg = exc.Message
            End If

            Helpers.ShowWarning(errmsg, "Ultimate Maps Downloader")
        Catch
            ' Something very bad has happened..
            MsgBox(exc.ToString())
        End Try
    End Sub
#End Region
#End Region

#Region "Application Log"
    Public Shared Sub LogInfo(ByVal log As String)
        LogHelper.Log.Info(log)
    End Sub
#End Region

#Region "Checking for Updates"
    Public Shared Sub CheckforUpdates()
        Dim UpdateUrl As String = "http://www.vendor.example/downloads/pad_ultimate_maps_downloader.xml"

        Dim client = New System.Net.WebClient()
        ' Downloads synchronously, so the calling thread waits for the request; network and parse
        ' errors reach the caller because this method has no Try.
        Dim xmlContent As String = client.DownloadString(UpdateUrl)
        Dim xml = New Xml.XmlDocument()
        xml.LoadXml(xmlContent)

        ' If the element path is missing, SelectSingleNode returns Nothing and reading InnerText
        ' throws.
        Dim UpdateProgramVersion As String = xml.SelectSingleNode("XML_DIZ_INFO/Program_Info/Program_Version").InnerText.Trim

        ' Captures Major and Minor plus an optional Patch. For "3.1" the Patch group is empty, so
        ' patch stays 0 below.
        Dim rgx = New Text.RegularExpressions.Regex("(?<Major>\d+)\.(?<Minor>\d+)(?:\.(?<Patch>\d+)){0,1}")
        Dim match = rgx.Match(UpdateProgramVersion)
        Dim UpdateApplicationVersionMajor As Integer = Integer.Parse(match.Groups("Major").Value)
        Dim UpdateApplicationVersionMinor As Integer = Integer.Parse(match.Groups("Minor").Value)
        Dim UpdateApplicationVersionPatch As Integer = 0
        If (match.Groups("Patch").Value IsNot Nothing AndAlso match.Groups("Patch").Value <> "") Then
            UpdateApplicationVersionPatch = Integer.Parse(match.Groups("Patch").Value)
        End If

        Dim confirmMsg As String = ""
        ' Compares major first, then minor only when majors are equal, then patch only when both
        ' are equal. For example, remote 3.1.0 against 3.0.9 takes the minor branch, while 2.9.9
        ' or 3.0.9 leaves the message empty.
        If (UpdateApplicationVersionMajor > ApplicationVersionMajor) Then
            confirmMsg = "New major update to version " & UpdateProgramVersion & " is available for download. Do you want to visit official UMD web page to see what’s new in the latest release?"
        ElseIf (UpdateApplicationVersionMajor = ApplicationVersionMajor AndAlso UpdateApplicationVersionMinor > ApplicationVersionMinor) Then
            confirmMsg = "New version " & UpdateProgramVersion & " is available for download with some new features. Do you want to visit official UMD web page to see what’s new in the latest release?"
        ElseIf (UpdateApplicationVersionMajor = ApplicationVersionMajor AndAlso UpdateApplicationVersionMinor = ApplicationVersionMinor AndAlso UpdateApplicationVersionPatch > ApplicationVersionPatch) Then
            confirmMsg = "New version " & UpdateProgramVersion & " (bug fixes and UI tweaks) is available for download. Do you want to visit official UMD web page to download latest release?"
        End If

        ' An empty message means the remote version is not newer, which includes an older one.
        If (confirmMsg <> "") Then
            If Helpers.ShowConfirm(confirmMsg, "Ultimate Maps Downloader") = True Then
                System.Diagnostics.Process.Start("http://www.vendor.example/ultimate_maps_downloader.aspx")
            End If
        Else
            Helpers.ShowInfo("No Updates Available, your program is up-to-date", "Ultimate Maps Downloader")
        End If
    End Sub
#End Region

End Class
