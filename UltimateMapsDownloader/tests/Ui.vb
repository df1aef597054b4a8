Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: AfterEachTest>

''' <summary>
''' Every test class belongs to this collection: they share the one running program, which is
''' closed after the last test
''' </summary>
<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

Public Class ProgramFixture
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Close()
    End Sub
End Class

''' <summary>
''' Starts the program once through its own entry point, on a thread of its own, and lets the
''' tests act on its windows on that thread and answer its dialogs as a user would.
''' </summary>
Public Module Ui
    Private m_Program As Thread = Nothing
    Private ReadOnly m_Answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly m_Done As New HashSet(Of Form)
    Private ReadOnly m_Acts As New Dictionary(Of Form, Action(Of Form))
    ''' <summary>Text of every message box shown, in order</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' Starts the program (first run: the About dialog is closed with OK) and waits for its
    ''' main window and first map window
    ''' </summary>
    Public Sub Start()
        If m_Program IsNot Nothing Then Return
        Answer(Of frmAbout)(Sub(f) f.DialogResult = DialogResult.OK)
        m_Program = New Thread(Sub() GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, Nothing))
        m_Program.SetApartmentState(ApartmentState.STA)
        m_Program.IsBackground = True
        m_Program.Start()
        Dim watcher As New Thread(AddressOf Watch)
        watcher.IsBackground = True
        watcher.Start()
        ' The map window has loaded when its project is made and the status bar is idle again.
        WaitFor(Function() Application.OpenForms.OfType(Of frmMap).Any(Function(f) f.Visible AndAlso f.UmdProject IsNot Nothing) AndAlso
                           MyAppForms.MainForm.lblStatusBarText.Caption.StartsWith("Ultimate Maps Downloader."))
        Run(Sub() Application.DoEvents())
    End Sub

    ''' <summary>Closes the program's main window, which ends the program</summary>
    Public Sub Close()
        If m_Program Is Nothing Then Return
        MyAppForms.MainForm.BeginInvoke(New MethodInvoker(Sub() MyAppForms.MainForm.Close()))
        m_Program.Join(10000)
    End Sub

    ''' <summary>Runs the action on the program's thread and waits for it</summary>
    Public Sub Run(ByVal action As Action)
        Start()
        Dim err As Exception = Nothing
        MyAppForms.MainForm.Invoke(New MethodInvoker(Sub()
                                                         Try
                                                             action()
                                                         Catch ex As Exception
                                                             err = ex
                                                         End Try
                                                     End Sub))
        If err IsNot Nothing Then Throw New TargetInvocationException(err)
    End Sub

    Public Function Run(Of T)(ByVal f As Func(Of T)) As T
        Dim result As T = Nothing
        Run(Sub() result = f())
        Return result
    End Function

    ''' <summary>Lets the program's thread handle what is waiting, for about ms milliseconds</summary>
    Public Sub Pump(Optional ByVal ms As Integer = 300)
        Dim until = Date.Now.AddMilliseconds(ms)
        Do
            Run(Sub() Application.DoEvents())
            Thread.Sleep(20)
        Loop While Date.Now < until
    End Sub

    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim until = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > until Then Throw New TimeoutException("condition not met in time")
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Drops the answers not used yet; gives their count</summary>
    Public Function ForgetAnswers() As Integer
        SyncLock m_Answers
            Dim n = m_Answers.Count
            m_Answers.Clear()
            Return n
        End SyncLock
    End Function

    ''' <summary>Answers the next form of type T that is shown, on the program's thread</summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        SyncLock m_Answers
            m_Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) act(CType(f, T))))
        End SyncLock
    End Sub

    ''' <summary>Answers the next message box with the button of the given result</summary>
    Public Sub AnswerMessage(ByVal result As DialogResult)
        SyncLock m_Answers
            m_Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(AddressOf IsMessageBox, Sub(f) f.DialogResult = result))
        End SyncLock
    End Sub

    ''' <summary>Answers the next open or save file dialog with the file name (and the filter of the 1-based index)</summary>
    Public Sub AnswerFile(ByVal fileName As String, Optional ByVal filterIndex As Integer = 0)
        SyncLock m_Answers
            m_Answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(AddressOf IsFileDialog,
                Sub(f)
                    If filterIndex > 0 Then AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList AndAlso c.Items.Count > 1).SelectedIndex = filterIndex - 1
                    Dim combo = AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    combo.Text = fileName
                    AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Contains("Open") OrElse b.Text.Contains("Save")).PerformClick()
                End Sub))
        End SyncLock
    End Sub

    Public Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    Private Function IsFileDialog(ByVal f As Form) As Boolean
        Return f.GetType().Name.Contains("FileDialog") OrElse (f.Text.Contains("Open") OrElse f.Text.Contains("Save")) AndAlso Not IsMessageBox(f)
    End Function

    Public Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>The text of a message box form</summary>
    Private Function MessageText(ByVal f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fld Is Nothing, f.Text, CStr(fld.GetValue(f)))
    End Function

    ''' <summary>
    ''' Watches the program's open windows and gives each queued answer to the first window it
    ''' fits. A message box nobody answers is closed after a while, so a test can't hang on it.
    ''' </summary>
    Private Sub Watch()
        Dim seen As New Dictionary(Of Form, Date)
        Do
            Thread.Sleep(100)
            Dim forms As Form()
            Try
                forms = Application.OpenForms.Cast(Of Form)().ToArray()
            Catch
                Continue Do
            End Try
            For Each f In forms
                If Not f.Visible Then Continue For
                If m_Done.Contains(f) Then
                    ' A message box answered before its dialog loop ran is still open: answer again.
                    If IsMessageBox(f) AndAlso m_Acts.ContainsKey(f) AndAlso Date.Now - seen(f) > TimeSpan.FromSeconds(1) Then
                        seen(f) = Date.Now
                        Dim again = f
                        f.BeginInvoke(New MethodInvoker(Sub() m_Acts(again)(again)))
                    End If
                    Continue For
                End If
                If IsMessageBox(f) AndAlso Not seen.ContainsKey(f) Then
                    seen(f) = Date.Now
                    SyncLock Messages
                        Messages.Add(MessageText(f))
                    End SyncLock
                End If
                Dim act As Action(Of Form) = Nothing
                SyncLock m_Answers
                    Dim i = m_Answers.FindIndex(Function(a) a.Key(f))
                    If i >= 0 Then
                        act = m_Answers(i).Value
                        m_Answers.RemoveAt(i)
                    End If
                End SyncLock
                If act Is Nothing AndAlso IsMessageBox(f) AndAlso Date.Now - seen(f) > TimeSpan.FromSeconds(5) Then
                    act = Sub(x) x.DialogResult = DialogResult.Cancel
                End If
                If act IsNot Nothing Then
                    m_Done.Add(f)
                    m_Acts(f) = act
                    If IsMessageBox(f) Then seen(f) = Date.Now
                    Dim form = f
                    f.BeginInvoke(New MethodInvoker(Sub() act(form)))
                End If
            Next
        Loop
    End Sub

    ''' <summary>Clicks the ribbon item with this Tag, or this Caption when it has no Tag</summary>
    Public Sub Click(ByVal ribbon As DevExpress.XtraBars.Ribbon.RibbonControl, ByVal tagOrCaption As String)
        Run(Sub() ribbon.Items.Cast(Of DevExpress.XtraBars.BarItem)().First(Function(i) tagOrCaption.Equals(If(i.Tag, i.Caption.Trim()))).PerformClick())
    End Sub

    ''' <summary>The active map window</summary>
    Public Function Map() As frmMap
        Return Run(Function() MyAppForms.MainForm.MdiChildren.OfType(Of frmMap)().Last())
    End Function

    ''' <summary>Messages shown since the count was n</summary>
    Public Function MessagesSince(ByVal n As Integer) As String
        SyncLock Messages
            Return String.Join(vbLf, Messages.Skip(n))
        End SyncLock
    End Function

End Module

''' <summary>
''' After each test: answers it queued but didn't use are dropped, so they can't answer the next
''' test's dialogs, and the pointer leaves the map, so that no map window still gets its moves
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class AfterEachTestAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Public Overrides Sub After(ByVal methodUnderTest As System.Reflection.MethodInfo)
        Ui.ForgetAnswers()
        Cursor.Position = Point.Empty
        Ui.Pump(500)
    End Sub
End Class
