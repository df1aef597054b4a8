''' <summary>
''' The program's log (log4net): log.txt in the settings folder, ApplicationData/UltimateMapsDownloader.
''' </summary>
Public NotInheritable Class LogHelper
    Public Shared ReadOnly Property Log As log4net.ILog

    ''' <summary>
    ''' Runs once, before Log is first used. It sets up only this assembly's repository, adding to
    ''' log.txt in a folder under ApplicationData with the date, the level padded to five
    ''' characters, the message and any exception.
    ''' </summary>
    Shared Sub New()
        Dim appender As New log4net.Appender.FileAppender With {
            .File = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "UltimateMapsDownloader", "log.txt"),
            .AppendToFile = True,
            .Layout = New log4net.Layout.PatternLayout("%date %-5level %message%newline%exception")}
        ' The appender opens its file with the settings above only once ActivateOptions is called.
        appender.ActivateOptions()
        log4net.Config.BasicConfigurator.Configure(log4net.LogManager.GetRepository(GetType(LogHelper).Assembly), appender)
        Log = log4net.LogManager.GetLogger(GetType(LogHelper))
    End Sub

    Private Sub New()
    End Sub

    Public Shared Sub LogException(ex As Exception)
        ' The exception is passed as well as its message, so the %exception part of the layout
        ' writes its details.
        Log.Error(ex.Message, ex)
    End Sub
End Class
