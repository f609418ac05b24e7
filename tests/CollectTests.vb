''' <summary>
''' The collection job through Form1 and the browser stand-in against the site stand-in, started behind
''' the licence check as a trial: the keyword file holds all but one keyword of the directory's first
''' page and six of that keyword's eight related searches, so that the run ends before its tenth new keyword.
''' </summary>
Public Class CollectTests

    Private Shared ReadOnly KnownKeywords As String() =
        File.ReadAllLines(Path.Combine(ProgramUser.DataDir, "keywords.txt")).Skip(1).Take(19).
        Concat(File.ReadAllLines(Path.Combine(ProgramUser.DataDir, "phrases.txt")).Take(6)).ToArray()

    ''' <summary>
    ''' What a full run adds: the directory's new keyword, its related searches (level 1), theirs (level 2),
    ''' then the keywords of the directory's last page.
    ''' </summary>
    Private Shared ReadOnly FullRun As String() =
        {"りんご", "りんご 花言葉", "りんご 産地", "りんご 品種 一覧", "りんご ジュース 作り方", "トマト", "なす", "きゅうり"}

    Private Const END_MESSAGE As String = "処理が終了しました。"

    ''' <summary>
    ''' A full run on the stored settings: keywords already in the file are skipped, and the tool
    ''' list holds the program's path after start but not once the form is disposed.
    ''' </summary>
    <Fact>
    Public Sub RunAddsDirectoryKeywordsThenTwoLevelsOfRelatedSearches()
        ProgramUser.Run(Sub(user)
                            ProgramUser.FreshStart(KnownKeywords)
                            user.Start()
                            Dim toolList As String = Path.Combine(Application.StartupPath, "ToolList.txt")
                            Assert.Contains(Application.ExecutablePath, File.ReadAllLines(toolList))
                            user.Form.Button1.PerformClick()
                            ' The run ends with the form closing itself, so its disposal marks the
                            ' end.
                            user.WaitUntil(Function() user.Form.IsDisposed)
                            ' Assert.Equal compares in order: the seeded keywords stay first and
                            ' unchanged, and new ones follow in the order they were found.
                            Assert.Equal(KnownKeywords.Concat(FullRun), ProgramUser.ReadKeywordFile())
                            Assert.Contains(END_MESSAGE, user.Messages)
                            Assert.DoesNotContain(Application.ExecutablePath, File.ReadAllLines(toolList))
                        End Sub)
    End Sub

    <Fact>
    Public Sub PausedRunResumesWhereItStoppedWhenRestartedWithA()
        ProgramUser.Run(Sub(user)
                            ProgramUser.FreshStart(KnownKeywords)
                            user.Start()
                            ' Pause once the third search page has been read, on the way to the next search.
                            Dim searches As Integer = 0
                            AddHandler user.Form.WebBrowser1.DocumentCompleted,
                                Sub(sender, e)
                                    If e.Url.AbsoluteUri.StartsWith("http://www.bing.com/search?q=") Then
                                        searches += 1
                                    ElseIf searches = 3 Then
                                        user.Form.Button2.PerformClick()
                                    End If
                                End Sub
                            user.Form.Button1.PerformClick()
                            user.WaitUntil(Function() user.Form.Button1.Enabled)
                            ' Paused, the fallback timer falls silent after its last tick and stops no later page.
                            user.WaitUntil(Function() Not user.Form.Timer1.Enabled, 15)
                            ' Closing the paused form is what the checks below rely on for saved
                            ' progress: the last search address, the work file and the keywords so
                            ' far.
                            user.Form.Close()
                            Assert.StartsWith("http://www.bing.com/search?q=", CollectKeywordTool.My.Settings.PastUrl)
                            Assert.True(File.Exists(Path.Combine(Application.StartupPath, "wk_key0.txt")))
                            ' Three result pages read leave exactly the first three new keywords,
                            ' the same prefix that a full run writes.
                            Assert.Equal(KnownKeywords.Concat(FullRun.Take(3)), ProgramUser.ReadKeywordFile())

                            ' A restart reads the settings that the closing saved.
                            CollectKeywordTool.My.Settings.Reload()
                            Dim urls As New List(Of String)
                            ' The handler is attached only after Start, so this relies on Start
                            ' returning before the first page completes.
                            user.Start("/a")
                            AddHandler user.Form.WebBrowser1.DocumentCompleted, Sub(sender, e) urls.Add(e.Url.AbsoluteUri)
                            user.WaitUntil(Function() user.Form.IsDisposed)
                            ' The resumed run opens on the search form, not on the directory's
                            ' first page, so the directory is not walked again.
                            Assert.Equal("http://www.bing.com/", urls(0))
                            ' The paused and resumed run ends with the same file as an
                            ' uninterrupted one: nothing lost, nothing repeated.
                            Assert.Equal(KnownKeywords.Concat(FullRun), ProgramUser.ReadKeywordFile())
                            Assert.Contains(END_MESSAGE, user.Messages)
                        End Sub)
    End Sub

    <Fact>
    Public Sub PageThatFailsToLoadIsLoadedAgainAndTheDirectoryIsWalkedOnce()
        Dim siteProxy As IWebProxy = WebRequest.DefaultWebProxy
        ' Opening and at once closing a listener on port 0 yields a port the system just handed
        ' out, on which nothing now listens.
        Dim closed As New TcpListener(IPAddress.Loopback, 0)
        closed.Start()
        closed.Stop()
        ProgramUser.Run(Sub(user)
                            ProgramUser.FreshStart(KnownKeywords)
                            user.Start()
                            Dim urls As New List(Of String)
                            AddHandler user.Form.WebBrowser1.DocumentCompleted,
                                Sub(sender, e)
                                    urls.Add(e.Url.AbsoluteUri)
                                    ' Restoring on every completed page means that only the first
                                    ' request goes to the dead port.
                                    WebRequest.DefaultWebProxy = siteProxy
                                End Sub
                            ' The first page is asked of a port that nothing listens on, so the browser shows its error page.
                            WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(closed.LocalEndpoint, IPEndPoint).Port)
                            user.Form.Button1.PerformClick()
                            user.WaitUntil(Function() user.Form.IsDisposed)
                            Assert.Equal(KnownKeywords.Concat(FullRun), ProgramUser.ReadKeywordFile())
                            Dim directoryPages As String() = urls.Where(Function(url) url.Contains("keywordlist")).ToArray()
                            Assert.Equal({directoryPages(0), directoryPages(0), directoryPages.Last()}, directoryPages)
                        End Sub)
        WebRequest.DefaultWebProxy = siteProxy
    End Sub

    <Fact>
    Public Sub SettingsConfirmedInForm2ReachTheRunAndCancelledOnesDoNot()
        ProgramUser.Run(Sub(user)
                            ProgramUser.FreshStart(KnownKeywords)
                            user.Start()
                            Dim shownLevels As New List(Of Decimal)
                            ' The first dialog lowers the related-search levels to 0 and confirms;
                            ' the second unchecks IsUnique and cancels.
                            user.OnDialog = Sub(dialog)
                                                Dim settings As Form2 = CType(dialog, Form2)
                                                shownLevels.Add(settings.NumericUpDownKaisou.Value)
                                                settings.NumericUpDownKaisou.Value = 0
                                                settings.ButtonOK.PerformClick()
                                            End Sub
                            user.Form.Button3.PerformClick()
                            user.OnDialog = Sub(dialog)
                                                Dim settings As Form2 = CType(dialog, Form2)
                                                shownLevels.Add(settings.NumericUpDownKaisou.Value)
                                                settings.CheckBoxIsUnique.Checked = False
                                                settings.ButtonCancel.PerformClick()
                                            End Sub
                            user.Form.Button3.PerformClick()
                            ' The second showing gives 0, so OK stored the value and each showing
                            ' reloads the settings; the 2 is the level at the test's start.
                            Assert.Equal({2D, 0D}, shownLevels)
                            Assert.True(CollectKeywordTool.My.Settings.IsUnique)

                            Dim help As String = ""
                            user.OnDialog = Sub(dialog)
                                                help = CType(dialog, FormHelp).TextBoxHelp.Text
                                                CType(dialog, FormHelp).ButtonClose.PerformClick()
                                            End Sub
                            user.Form.Button4.PerformClick()
                            Assert.Contains("/a", help)

                            ' No level of related searches: only the directory's keywords are added.
                            user.Form.Button1.PerformClick()
                            user.WaitUntil(Function() user.Form.IsDisposed)
                            ' With 0 levels no search runs, so only the new directory keywords
                            ' follow the seeded ones: the first page's newest and the last page's
                            ' three.
                            Assert.Equal(KnownKeywords.Concat({"りんご", "トマト", "なす", "きゅうり"}), ProgramUser.ReadKeywordFile())
                        End Sub)
    End Sub

End Class
