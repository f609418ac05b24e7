Imports System.Configuration
Imports System.Net
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the user in a test: starts Form1 as the program does (its default instance, the licence check
''' first), answers the dialogs that it opens and waits for the run, on an STA thread with its own
''' message loop. The site stand-in serves the data files beside it, reached as the proxy.
''' </summary>
Friend NotInheritable Class ProgramUser

    Public Shared ReadOnly DataDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly KeywordFile As String = Path.Combine(Path.GetTempPath(), "CollectKeywordToolTest", "Keyword.txt")
    Private Shared ReadOnly ShiftJis As Encoding = Encoding.GetEncoding("Shift-JIS")

    ''' <summary>Message boxes seen, each closed as with OK.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The text of each licence prompt.</summary>
    Public ReadOnly LicencePrompts As New List(Of String)
    ''' <summary>The key typed at each licence prompt; with none left the prompt is cancelled.</summary>
    Public ReadOnly Codes As New Queue(Of String)
    ''' <summary>What the user does in any other dialog (Form2, FormHelp).</summary>
    Public OnDialog As Action(Of Form)
    Public Form As Form1
    Private WithEvents timer As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
    Private busy As Boolean

    Shared Sub New()
        Dim port As Integer = SiteServer.Start(0, Path.Combine(DataDir, "keywords.txt"), Path.Combine(DataDir, "phrases.txt"))
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", port)
    End Sub

    Public Shared Sub Run(ByVal test As Action(Of ProgramUser))
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim uiThread As New Thread(Sub()
                                       Dim user As New ProgramUser()
                                       Try
                                           test(user)
                                       Catch ex As Exception
                                           failure = ExceptionDispatchInfo.Capture(ex)
                                       Finally
                                           user.timer.Dispose()
                                           If Not user.Form?.IsDisposed Then user.Form.Dispose()
                                       End Try
                                   End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        uiThread.Join()
        failure?.Throw()
    End Sub

    ''' <summary>
    ''' The settings of a first start, the keyword file holding the given lines, and no saved progress.
    ''' </summary>
    Public Shared Sub FreshStart(ByVal keywords As IEnumerable(Of String))
        For Each setting As SettingsProperty In CollectKeywordTool.My.Settings.Properties
            CollectKeywordTool.My.Settings(setting.Name) = Convert.ChangeType(setting.DefaultValue, setting.PropertyType)
        Next
        CollectKeywordTool.My.Settings.FilePath = KeywordFile
        Directory.CreateDirectory(Path.GetDirectoryName(KeywordFile))
        File.WriteAllText(KeywordFile, String.Join(vbCrLf, keywords), ShiftJis)
        For Each work As String In Directory.GetFiles(Application.StartupPath, "wk_key*.txt")
            File.Delete(work)
        Next
    End Sub

    Public Shared Function ReadKeywordFile() As String()
        Return File.ReadAllLines(KeywordFile, ShiftJis)
    End Function

    ''' <summary>
    ''' Starts the program with the given command line and waits until its window is loaded.
    ''' </summary>
    Public Sub Start(ParamArray args() As String)
        Dim application As Object = CollectKeywordTool.My.MyProject.Application
        application.GetType().GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).
            SetValue(application, New ObjectModel.ReadOnlyCollection(Of String)(args))
        Form = CollectKeywordTool.My.MyProject.Forms.Form1
        Form.Show()
    End Sub

    Public Sub WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 120)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("messages: " & String.Join(" / ", Messages))
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        If busy Then Return
        busy = True
        Try
            For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If Not dialog.Visible OrElse dialog Is Form OrElse TypeOf dialog Is FormLicenseSleep Then Continue For
                If TypeOf dialog Is FormLicense Then
                    Dim licence As FormLicense = CType(dialog, FormLicense)
                    LicencePrompts.Add(licence.LabelText.Text)
                    If Codes.Count > 0 Then
                        licence.TextBoxCode.Text = Codes.Dequeue()
                        licence.ButtonOK.PerformClick()
                    Else
                        licence.ButtonCancel.PerformClick()
                    End If
                ElseIf dialog.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)))
                    dialog.Close()
                Else
                    OnDialog(dialog)
                End If
            Next
        Finally
            busy = False
        End Try
    End Sub

End Class
