''' <summary>
''' The start behind the licence check: the prompt, the trial start and its launch count.
''' </summary>
Public Class LicenceTests

    ''' <summary>
    ''' The message shown when the trial starts; LastLaunchCountClosesTheProgram checks that it is
    ''' absent once the launch count is used up.
    ''' </summary>
    Private Const TRIAL_MESSAGE As String = "ライセンスキーが違います。試用版として起動します。"

    <Fact>
    Public Sub EmptyKeyStartsTheTrialAndCountsTheLaunch()
        ' Run executes the body on its own STA thread and rethrows any assertion failure from
        ' there on the test thread.
        ProgramUser.Run(Sub(user)
                            ' FreshStart resets every setting to its default, so KKType begins
                            ' from its default value.
                            ProgramUser.FreshStart({})
                            user.Start()
                            Assert.Equal({"ライセンスキーを入力してください。[ 1回目]"}, user.LicencePrompts)
                            Assert.Contains(TRIAL_MESSAGE, user.Messages)
                            Assert.EndsWith("【試用版】", user.Form.Text)
                            ' An empty key at the first prompt changes the stored KKType value,
                            ' which is how the launch gets counted.
                            Assert.Equal("gjgvrjljls", CollectKeywordTool.My.Settings.KKType)
                        End Sub)
    End Sub

    <Fact>
    Public Sub WrongKeysAreRefusedThreeTimesThenTheTrialStarts()
        ProgramUser.Run(Sub(user)
                            ProgramUser.FreshStart({})
                            ' A 32-character code reaches decryption; a code of another length does not.
                            user.Codes.Enqueue("q83vEjRWeJASNFZ4kBI0VniQEjRWeJAS")
                            ' After these two keys Codes is empty, so ProgramUser cancels the
                            ' third prompt.
                            user.Codes.Enqueue("0123456789")
                            user.Start()
                            ' Three prompts numbered 1 to 3 are expected: two for the refused
                            ' keys, one for the cancelled third.
                            Assert.Equal({1, 2, 3}.Select(Function(i) "ライセンスキーを入力してください。[ " & i & "回目]"), user.LicencePrompts)
                            Assert.EndsWith("【試用版】", user.Form.Text)
                        End Sub)
    End Sub

    <Fact>
    Public Sub LastLaunchCountClosesTheProgram()
        ProgramUser.Run(Sub(user)
                            ProgramUser.FreshStart({})
                            ' This KKType value must mark the last allowed launch, as the expected
                            ' closing message shows.
                            CollectKeywordTool.My.Settings.KKType = "uefnenn"
                            user.Start()
                            Assert.Contains("ライセンスキーが違います。起動回数の上限に達しましたので終了します。", user.Messages)
                            Assert.DoesNotContain(TRIAL_MESSAGE, user.Messages)
                            ' Instead of starting the trial, the program closes its window, so the
                            ' form ends up disposed.
                            Assert.True(user.Form.IsDisposed)
                        End Sub)
    End Sub

End Class
