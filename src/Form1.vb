' Drives a browser control through a keyword-harvesting crawl: it reads a keyword list page, runs
' a search for each keyword found, and follows the related searches on each results page down to a
' configured depth, appending every new keyword to a Shift-JIS text file. Control moves through
' timers rather than straight calls. DoUrl navigates and arms Timer1, DocumentCompleted arms
' Timer2, and either tick calls DoNext3, which parses the loaded page and hands off to DoNext2 or
' DoNext2b. The crawl position (indexes, URLs, pending keyword lists) lives in form fields. That
' state is persisted through My.Settings and wk_key files, so a stopped or closed run can resume.
' A license check at startup either clears the launch counter or switches to a trial mode that
' caps launches and registrations.
Imports System.Linq
Imports mshtml
Imports System.IO
Imports System.Text
Public Class Form1

    ''' <summary>
    ''' Launch counter states, ordered. GetKKType maps the stored KKType string to a member and
    ''' AddKKType advances it one step. uefnenn is the cap, so a user without a license gets 10
    ''' trial launches (efwjlkwej through fjoejwfj) before Ninsyou2 refuses to start.
    ''' </summary>
    Private Enum KidouKaisuuType
        efwjlkwej
        gjgvrjljls
        vwreoijwer
        iewfwernvfknvk
        vcnoerwvnoewrho
        wenjfnhwoefn
        werjlwerj
        efwenflew
        uierfknkn
        fjoejwfj
        uefnenn
    End Enum

    Private Const IS_PREMIUM As Boolean = False
    Private ReadOnly MINIMUM_VALUE As Decimal = 5000
    Private Const KEY_VALUE As String = "Enter_Key66u"
    Private Const AN_VALUE As String = "Open_Key_Normal_051"
    Private Const AN_VALUE_PREMIUM As String = "Open_Key_Premium_81"

    ''' <summary>
    ''' ME_TEXT is a format string whose two placeholders take the current position and the total.
    ''' Form1_Load rebuilds it from Me.Text after Ninsyou2, so any trial suffix stays in the title.
    ''' </summary>
    Private PRODUCT_NAME As String = System.Windows.Forms.Application.ProductName
    Private ME_TEXT As String = PRODUCT_NAME & " [ {0}/{1} ]"
    ''' <summary>
    ''' Every read and write of the keyword file and the wk_key resume files uses this encoding, so
    ''' those files must stay Shift-JIS.
    ''' </summary>
    Private ReadOnly TEXT_ENCODING As Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")

    ''' <summary>
    ''' Number of entries in userList, shown as the total in the title while DoNext2 walks userList.
    ''' </summary>
    Private maxCount As Long = 0
    ''' <summary>
    ''' Position in userList. It starts at -1 so the first increment in DoNext2 lands on 0, and -1
    ''' is also the floor ReadUserInfo clamps to.
    ''' </summary>
    Private currentIndex As Long = -1
    Private currentIndex2 As Long = -1
    ''' <summary>
    ''' Counts every keyword DoNext2b moves to across all pages, unlike currentIndex2, which resets
    ''' per page. The trial check uses this running count.
    ''' </summary>
    Private currentIndexTotal As Long = -1
    ''' <summary>
    ''' Filled by splitting a single string on CRLF. A string with no CRLF yields a one-element
    ''' array, so maxCount becomes 1.
    ''' </summary>
    Private userList() As String
    Private currentKeywordList() As String
    ''' <summary>
    ''' One row per depth level of related searches, each row holding up to 8 result keywords
    ''' (indexes 0 to 7). DoProcess resizes it to My.Settings.Kaisou rows. DoNext3 fills row
    ''' kaisouIndex from a results page and consumes rows from the last non-empty entry backwards.
    ''' </summary>
    Private subKeywordList(7)() As String
    Private readerUrl As String = ""
    ''' <summary>
    ''' Every harvested keyword, each framed by CRLF on both sides. That framing lets AddKeyword
    ''' test for a whole-line match with Contains.
    ''' </summary>
    Private keywordList As String = vbCrLf
    Private isStart As Boolean = True
    Private pastUrl As String = ""
    ''' <summary>
    ''' Keywords registered in this session. Once it reaches 10, every further registration rechecks
    ''' the license.
    ''' </summary>
    Private tourokuCount As Long = 0
    ''' <summary>
    ''' Address of the keyword list's next-page link. DoNext2b navigates here once the current
    ''' page's keywords are used up.
    ''' </summary>
    Private nextSearchUrl As String = ""
    ''' <summary>
    ''' Current depth in subKeywordList. A results page stores its related searches in row
    ''' kaisouIndex.
    ''' </summary>
    Private kaisouIndex As Int32 = 0
    Private currentIndex3 As Long = -1
    Private targetSearchKeyword As String = ""
    ''' <summary>
    ''' ユーザー情報の読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadUserInfo()
        ' Resume state is restored only when a past URL is stored. DoNext2 clears PastUrl when a
        ' run finishes, so a completed run starts fresh.
        If Not String.IsNullOrEmpty(My.Settings.PastUrl) Then
            ' Saved indexes are reduced by one so the next increment in DoNext2 or DoNext2b
            ' revisits the entry that was in progress. For example, a saved 4 becomes 3 here and
            ' is incremented back to 4.
            currentIndex = My.Settings.currentIndex - 1
            currentIndex2 = My.Settings.currentIndex2 - 1
            currentIndex3 = My.Settings.currentIndex3 - 1
            ' A saved value of 0 or below would give -2 or less, so the indexes are clamped to the
            ' -1 starting value.
            If currentIndex < -1 Then currentIndex = -1
            If currentIndex2 < -1 Then currentIndex2 = -1
            If currentIndex3 < -1 Then currentIndex3 = -1
            readerUrl = My.Settings.readerUrl
            nextSearchUrl = My.Settings.nextSearchUrl
            kaisouIndex = My.Settings.kaisouIndex
            targetSearchKeyword = My.Settings.targetSearchKeyword
            Try
                Dim tmpText = File.ReadAllText(Application.StartupPath & "\wk_key.txt", TEXT_ENCODING)
                tmpText = tmpText.Trim()
                ' Replace is not repeated on overlapping matches, so a run of blank lines needs
                ' several passes. For example, three CRLFs in a row become two after one pass and
                ' one after the next.
                While tmpText.IndexOf(vbCrLf & vbCrLf) >= 0 OrElse tmpText.IndexOf(vbLf & vbLf) >= 0
                    tmpText = tmpText.Replace(vbCrLf & vbCrLf, vbCrLf)
                    tmpText = tmpText.Replace(vbLf & vbLf, vbLf)
                End While
                ' A missing or unreadable wk_key.txt leaves currentKeywordList as it was, because
                ' the empty Catch swallows the error.
                currentKeywordList = tmpText.Trim().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Catch ex As Exception

            End Try
            Try
                Dim tmpCnt As Int32 = 0
                ' Reads wk_key0.txt, wk_key1.txt and so on, one row per file. The loop has no exit
                ' condition and ends only when a read throws at the first missing file.
                Do While True
                    Dim tmpText = File.ReadAllText(Application.StartupPath & "\wk_key" & tmpCnt & ".txt", TEXT_ENCODING)
                    ReDim Preserve subKeywordList(tmpCnt)
                    subKeywordList(tmpCnt) = tmpText.Trim().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                    tmpCnt += 1
                Loop
            Catch ex As Exception

            End Try
        End If

        Try
            Dim getUserListUrl As String = "http://d.hatena.ne.jp/keywordlist?r=1&s=created"
            ' The split has no CRLF to split on, so userList always ends up with exactly one
            ' entry.
            userList = getUserListUrl.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            maxCount = userList.GetLongLength(0)
        Catch ex As Exception

        End Try

        Try

            ' The keyword file is loaded only when IsAddUrlList is on. Otherwise keywordList keeps
            ' its CRLF-only start, and WriteUserInfo then writes back only this session's
            ' keywords.
            If My.Settings.IsAddUrlList = True Then

                If String.IsNullOrEmpty(My.Settings.FilePath) Then
                    My.Settings.FilePath = Application.StartupPath & "\Keyword.txt"
                    My.Settings.Save()
                End If

                Try
                    ' Takes everything before the last backslash as the folder. A path with no
                    ' backslash makes Substring throw, and the empty Catch skips creating the
                    ' folder.
                    Dim strDir As String = My.Settings.FilePath.Substring(0, My.Settings.FilePath.LastIndexOf("\"))
                    If Not System.IO.Directory.Exists(strDir) Then
                        System.IO.Directory.CreateDirectory(strDir)
                    End If
                Catch ex As Exception

                End Try


                ' CRLF is added at both ends so the first and last lines also match the framed
                ' lookup in AddKeyword.
                keywordList = vbCrLf & File.ReadAllText(My.Settings.FilePath, TEXT_ENCODING) & vbCrLf
            End If
        Catch ex As Exception
            MessageBox.Show("キーワードファイルが見つからないか、読み込みに失敗しました。")
        End Try

    End Sub

    ''' <summary>
    ''' ユーザー情報の保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WriteUserInfo()
        '情報の書き込み
        Try
            If String.IsNullOrEmpty(My.Settings.FilePath) Then
                My.Settings.FilePath = Application.StartupPath & "\Keyword.txt"
                My.Settings.Save()
            End If
            Try
                Dim strDir As String = My.Settings.FilePath.Substring(0, My.Settings.FilePath.LastIndexOf("\"))
                If Not System.IO.Directory.Exists(strDir) Then
                    System.IO.Directory.CreateDirectory(strDir)
                End If
            Catch ex As Exception

            End Try
            ' The Trim removes the leading and trailing CRLF framing before writing, and
            ' ReadUserInfo puts it back on the next load.
            File.WriteAllText(My.Settings.FilePath, keywordList.Trim(), TEXT_ENCODING)
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
        ' Resume state is written only while a past URL exists, which matches the condition
        ' ReadUserInfo uses to read it back.
        If Not String.IsNullOrEmpty(My.Settings.PastUrl) Then
            My.Settings.currentIndex = CInt(currentIndex)
            My.Settings.currentIndex2 = CInt(currentIndex2)
            My.Settings.currentIndex3 = CInt(currentIndex3)
            My.Settings.readerUrl = readerUrl
            My.Settings.nextSearchUrl = nextSearchUrl
            My.Settings.kaisouIndex = kaisouIndex
            My.Settings.targetSearchKeyword = targetSearchKeyword

            Try
                ' Joins with CRLF and collapses blank lines the same way ReadUserInfo does, so an
                ' entry left blank is not written as an empty line.
                Dim tmpText = String.Join(vbCrLf, currentKeywordList)
                tmpText = tmpText.Trim()
                While tmpText.IndexOf(vbCrLf & vbCrLf) >= 0 OrElse tmpText.IndexOf(vbLf & vbLf) >= 0
                    tmpText = tmpText.Replace(vbCrLf & vbCrLf, vbCrLf)
                    tmpText = tmpText.Replace(vbLf & vbLf, vbLf)
                End While
                File.WriteAllText(Application.StartupPath & "\wk_key.txt", tmpText, TEXT_ENCODING)
            Catch ex As Exception

            End Try
            Try
                Dim tmpCnt As Int32 = 0
                ' Writes one wk_keyN.txt per row of subKeywordList. The loop ends only when the
                ' index runs past the array and the empty Catch absorbs the error.
                Do While True
                    File.WriteAllText(Application.StartupPath & "\wk_key" & tmpCnt & ".txt", String.Join(vbCrLf, subKeywordList(tmpCnt)), TEXT_ENCODING)
                    tmpCnt += 1
                Loop
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' 認証判定
    ''' </summary>
    ''' <param name="str">認証文字列</param>
    ''' <param name="str2">誕生日[YYYYMMDD]</param>
    ''' <returns>True:正常[認証成立]、False:異常[認証不成立]</returns>
    ''' <remarks></remarks>
    Private Function Ninsyou(ByVal str As String, ByVal str2 As String) As Boolean
        ' Blank codes and codes whose length is not 32 are rejected before any decryption is
        ' attempted.
        If String.IsNullOrEmpty(str.Trim()) Then
            Return False
        End If
        If str.Length <> 32 Then
            Return False
        End If

        Dim strValue As String
        Dim wkVal() As Char = str2.ToCharArray()

        ' The decryption key is the birthday, then KEY_VALUE, then the birthday reversed character
        ' by character. For example, "19900307" gives "19900307" & KEY_VALUE & "70300991".
        str2 &= KEY_VALUE
        For iCnt As Int32 = wkVal.Length - 1 To 0 Step -1
            str2 &= wkVal(iCnt)
        Next
        ' The code is valid only when it decrypts to exactly AN_VALUE under that key.
        strValue = EncryptUtil.DecryptString(str, str2)
        Return AN_VALUE = strValue
    End Function
    Private Function NinsyouCheck()

        Dim wkStr As String = My.Settings.Code
        Dim wkBirthDay As String = ""
        Dim wkInt As Int32

        ' Builds YYYYMMDD from the stored settings. Month and day are zero-padded but the year is
        ' not. For example, year 1990, month 3, day 7 gives "19900307".
        wkBirthDay &= My.Settings.birthdayYear.ToString()
        Dim wkMonth As String
        wkInt = My.Settings.birthdayMonth
        wkMonth = wkInt.ToString().PadLeft(2, "0"c)
        wkBirthDay &= wkMonth
        wkInt = My.Settings.birthdayDay
        wkBirthDay &= wkInt.ToString().PadLeft(2, "0"c)

        Return Ninsyou(wkStr, wkBirthDay)
    End Function
    Private Sub Ninsyou2()

        Try
            Dim iCnt As Int32 = 0
            Dim returnFlg As Boolean = True

            ' Keeps prompting while the stored code fails. FormLicense is expected to update
            ' My.Settings.Code before NinsyouCheck runs again.
            Do While NinsyouCheck() = False
                returnFlg = True
                iCnt += 1
                ' Three prompts are allowed. On the fourth failure iCnt is 4 and the loop gives up
                ' with returnFlg False.
                If iCnt > 3 Then
                    returnFlg = False
                    Exit Do
                End If

                FormLicense.LabelText.Text = "ライセンスキーを入力してください。[ " & iCnt & "回目]"
                FormLicense.ShowDialog()
                ' An empty code after the dialog counts as giving up and ends the prompting at
                ' once.
                If String.IsNullOrEmpty(My.Settings.Code) Then
                    returnFlg = False
                    Exit Do
                End If
            Loop

            If Not returnFlg Then
                ' At the cap the form closes instead of starting in trial mode. Form1_Load also
                ' reads GetKKType afterwards, to block auto-start.
                If GetKKType() >= KidouKaisuuType.uefnenn Then
                    MessageBox.Show("ライセンスキーが違います。起動回数の上限に達しましたので終了します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Close()
                    Return
                End If
                AddKKType()
                MessageBox.Show("ライセンスキーが違います。試用版として起動します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Text &= " 【試用版】"
            Else
                ' A valid license resets the launch counter, so the trial count starts over if the
                ' license later fails.
                My.Settings.KKType = ""
            End If

            My.Settings.Save()
        Catch ex As Exception
            MessageBox.Show("起動処理でエラーが発生しました。アプリケーションを終了します。" & vbCrLf & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End Try

    End Sub
    Private Sub Ninsyou3()

        Try
            ' Called on every step of a run. While the license fails, each step waits for
            ' FormLicenseSleep to close before going on.
            If NinsyouCheck() = False Then
                If Not Me.WebBrowser1.IsDisposed Then
                    FormLicenseSleep.ShowDialog()
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Function Ninsyou4()

        Try
            ' When the license check fails, this saves resume state and exits the application, and
            ' callers stop their step on the False result.
            If NinsyouCheck() = False Then
                MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。", "メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.WriteUserInfo()
                Application.Exit()
                Return False
            End If
        Catch ex As Exception
            Application.Exit()
            Return False
        End Try

        Return True
    End Function

    Private Function GetKKType() As Integer

        ' An empty setting counts as the first state.
        Dim retKKType As KidouKaisuuType = KidouKaisuuType.efwjlkwej
        Dim wkStr As String = My.Settings.KKType

        Select Case wkStr

            Case ""
                retKKType = KidouKaisuuType.efwjlkwej
            Case KidouKaisuuType.efwjlkwej.ToString()
                retKKType = KidouKaisuuType.efwjlkwej
            Case KidouKaisuuType.gjgvrjljls.ToString()
                retKKType = KidouKaisuuType.gjgvrjljls
            Case KidouKaisuuType.vwreoijwer.ToString()
                retKKType = KidouKaisuuType.vwreoijwer
            Case KidouKaisuuType.iewfwernvfknvk.ToString()
                retKKType = KidouKaisuuType.iewfwernvfknvk
            Case KidouKaisuuType.vcnoerwvnoewrho.ToString()
                retKKType = KidouKaisuuType.vcnoerwvnoewrho
            Case KidouKaisuuType.wenjfnhwoefn.ToString()
                retKKType = KidouKaisuuType.wenjfnhwoefn
            Case KidouKaisuuType.werjlwerj.ToString()
                retKKType = KidouKaisuuType.werjlwerj
            Case KidouKaisuuType.efwenflew.ToString()
                retKKType = KidouKaisuuType.efwenflew
            Case KidouKaisuuType.uierfknkn.ToString()
                retKKType = KidouKaisuuType.uierfknkn
            Case KidouKaisuuType.fjoejwfj.ToString()
                retKKType = KidouKaisuuType.fjoejwfj
            ' Any value that matches no member name is treated as the cap, uefnenn.
            Case Else
                retKKType = KidouKaisuuType.uefnenn

        End Select

        Return retKKType
    End Function
    Private Sub AddKKType()

        Dim wkStr As String = My.Settings.KKType

        ' Advances the stored counter one state along the enum order. The last state and any
        ' unknown value both store uefnenn, so the counter never wraps.
        Select Case wkStr

            Case ""
                My.Settings.KKType = KidouKaisuuType.gjgvrjljls.ToString()
            Case KidouKaisuuType.efwjlkwej.ToString()
                My.Settings.KKType = KidouKaisuuType.gjgvrjljls.ToString()
            Case KidouKaisuuType.gjgvrjljls.ToString()
                My.Settings.KKType = KidouKaisuuType.vwreoijwer.ToString()
            Case KidouKaisuuType.vwreoijwer.ToString()
                My.Settings.KKType = KidouKaisuuType.iewfwernvfknvk.ToString()
            Case KidouKaisuuType.iewfwernvfknvk.ToString()
                My.Settings.KKType = KidouKaisuuType.vcnoerwvnoewrho.ToString()
            Case KidouKaisuuType.vcnoerwvnoewrho.ToString()
                My.Settings.KKType = KidouKaisuuType.wenjfnhwoefn.ToString()
            Case KidouKaisuuType.wenjfnhwoefn.ToString()
                My.Settings.KKType = KidouKaisuuType.werjlwerj.ToString()
            Case KidouKaisuuType.werjlwerj.ToString()
                My.Settings.KKType = KidouKaisuuType.efwenflew.ToString()
            Case KidouKaisuuType.efwenflew.ToString()
                My.Settings.KKType = KidouKaisuuType.uierfknkn.ToString()
            Case KidouKaisuuType.uierfknkn.ToString()
                My.Settings.KKType = KidouKaisuuType.fjoejwfj.ToString()
            Case KidouKaisuuType.fjoejwfj.ToString()
                My.Settings.KKType = KidouKaisuuType.uefnenn.ToString()
            Case Else
                My.Settings.KKType = KidouKaisuuType.uefnenn.ToString()

        End Select

    End Sub


    ''' <summary>
    ''' フォームの読み込み
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Call ToolListUtil.WriteToolListFilePath(True)

            Try
                My.Settings.AutoKidou = False
                ' Only "/a" as the first argument turns on automatic start. Any other argument
                ' leaves it off.
                If My.Application.CommandLineArgs.Count > 0 AndAlso
                    My.Application.CommandLineArgs(0) = "/a" Then
                    My.Settings.AutoKidou = True
                End If

            Catch ex As Exception

            End Try


            Me.Text = PRODUCT_NAME
            ' The license check runs before ReadUserInfo, so a capped trial can close the form
            ' before any state is loaded.
            Ninsyou2()

            ' Auto-start is turned off once the launch cap is reached.
            If GetKKType() >= KidouKaisuuType.uefnenn Then
                My.Settings.AutoKidou = False
            End If


            ME_TEXT = Me.Text & " [ {0}/{1} ]"
            Me.Button1.Text = "実行/再開"
            Me.Button2.Text = "一時中止"

            ' Timer1 is the fallback wait for a page. It is 5 seconds plus the configured
            ' DocumentReadTimer, in milliseconds.
            Me.Timer1.Interval = 5000 + My.Settings.DocumentReadTimer
            WebBrowser1.ScriptErrorsSuppressed = True
            My.Settings.DebugMode = True

            Me.Height = Me.Height + 50

            ' Loads keywords and resume state before auto-start can call OnOff. DoProcess then
            ' calls ReadUserInfo again.
            ReadUserInfo()

            If IsAutoKidou() Then
                OnOff(True)
            End If

        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally

        End Try
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Button1.Focus()
    End Sub

    ''' <summary>
    ''' フォームのクローズングイベント
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Form1_FormClosing(sender As Object,
                                   e As FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' WriteUserInfo does not save My.Settings on its own, so the explicit Save persists
            ' the resume values it set.
            WriteUserInfo()
            My.Settings.Save()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally

        End Try

    End Sub

    Private Function IsAutoKidou() As Boolean
        Try
            ' If reading the setting throws, the function falls through and returns False.
            If My.Settings.AutoKidou = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        End Try

    End Function

    Private Sub OnOff(ByVal flg As Boolean)
        Try
            ' Button1's enabled state is the run flag that every step checks. Disabled Button1
            ' means a run is in progress.
            If flg = True Then
                Me.Button1.Enabled = False
                Me.Button2.Enabled = True
                DoProcess()
            Else
                Me.Button1.Enabled = True
                Me.Button2.Enabled = False
                ' Pausing saves resume state. A step already waiting on a timer exits at its
                ' Button1 check.
                WriteUserInfo()
            End If

        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' ON
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        OnOff(True)
    End Sub

    ''' <summary>
    ''' OFF
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Button2_Click_1(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        OnOff(False)
    End Sub

    ''' <summary>
    ''' サイズ変更
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps Panel1 65 pixels shorter than the form.
        Me.Panel1.Height = Me.Height - 65
    End Sub

    ''' <summary>
    ''' 処理実行
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoProcess()

        ' Reloads keywords and resume state so each start or resume begins from what was last
        ' saved.
        ReadUserInfo()

        ' Resizes to one row per configured depth level. Each row gets 8 slots, and ReDim Preserve
        ' keeps any entries restored from the wk_key files. With Kaisou at 0 the array becomes
        ' empty and the loop does not run.
        ReDim Preserve subKeywordList(My.Settings.Kaisou - 1)
        For mCnt As Int32 = 0 To subKeywordList.Length - 1
            ReDim Preserve subKeywordList(mCnt)(7)
        Next

        DoNext2()


    End Sub

    ''' <summary>
    ''' 次の処理へ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoNext2()
        Try
            ' Each step returns at once while the run is paused.
            If Button1.Enabled = True Then
                Exit Sub
            End If


            ' After the tenth entry the license is rechecked. In trial mode Ninsyou4 exits the
            ' application, so no further entry is reached.
            If currentIndex = 9 AndAlso Not Ninsyou4() Then
                Exit Sub
            End If
            If currentIndex > 9 AndAlso Me.Text.Contains("【試用版】") Then
                MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。")
                Me.Close()
                Exit Sub
            End If

            ' Moves to the next userList entry. Since userList holds one entry, the first branch
            ' runs only when currentIndex becomes 0, and any later call ends the run.
            currentIndex = currentIndex + 1

            GC.Collect()
            GC.WaitForPendingFinalizers()

            If userList.Length > currentIndex Then

                Me.Text = String.Format(ME_TEXT, currentIndex + 1, maxCount)

                Ninsyou3()

                isStart = True
                ' Resumes from the last loaded page if one was stored. Otherwise the run starts at
                ' the keyword list.
                If String.IsNullOrEmpty(My.Settings.PastUrl) Then
                    readerUrl = "http://d.hatena.ne.jp/keywordlist?r=1&s=created"
                Else
                    readerUrl = My.Settings.PastUrl
                    ' A stored search-result address is not reloaded directly. The run goes to the
                    ' search start address instead.
                    If readerUrl.StartsWith("http://www.bing.com/search?q=") Then
                        readerUrl = "http://search.bing.com/results.aspx?q="
                    End If
                End If
                DoUrl(readerUrl)
            Else
                '処理終了
                My.Settings.PastUrl = ""
                ' PastUrl is cleared before saving, so ReadUserInfo and WriteUserInfo skip resume
                ' state from now on.
                My.Settings.Save()
                Me.Timer1.Enabled = False
                Me.Timer2.Enabled = False
                ToolListUtil.WriteToolListFilePath(False)
                If My.Settings.ShowProcessEndMessage = True Then
                    MessageBox.Show("処理が終了しました。")
                End If
                Me.Close()
            End If

        Catch ex As Exception
            DebugUtil.CatchException(ex)
            DoNext2()
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 次の処理へ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoNext2b()

        Try
            ' The checks here mirror DoNext2, but the trial limit counts keywords across all pages
            ' through currentIndexTotal.
            If Button1.Enabled = True Then
                Exit Sub
            End If
            If currentIndexTotal = 9 AndAlso Not Ninsyou4() Then
                Exit Sub
            End If
            If currentIndexTotal > 9 AndAlso Me.Text.Contains("【試用版】") Then
                MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。")
                Me.Close()
                Exit Sub
            End If

            ' Both counters advance together. currentIndex2 is reset to -1 for each new keyword
            ' list page, while currentIndexTotal keeps growing.
            currentIndex2 = currentIndex2 + 1

            currentIndexTotal = currentIndexTotal + 1

            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' Skips blank entries by advancing currentIndex2 until it finds a keyword or runs out.
            ' Entries may carry a leading line feed from the Cr split in DoNext3, which the Trim
            ' removes.
            Do While True
                Me.Text = String.Format(ME_TEXT, currentIndex2 + 1, currentKeywordList.Length)

                Ninsyou3()

                ' With depth 0, or once this page's keywords are used up, the run goes to the next
                ' keyword list page. An empty nextSearchUrl makes DoUrl throw, and the Catch falls
                ' back to DoNext2.
                If My.Settings.Kaisou = 0 OrElse
                    currentKeywordList.Length <= currentIndex2 Then
                    DoUrl(nextSearchUrl)
                    Exit Do
                End If
                ' The chosen keyword is held in targetSearchKeyword. DoNext3 types it into the
                ' search box once the search home page has loaded.
                targetSearchKeyword = currentKeywordList(CInt(currentIndex2)).Trim()
                If String.IsNullOrEmpty(targetSearchKeyword) = False Then
                    readerUrl = "http://search.bing.com/results.aspx?q="
                    DoUrl(readerUrl)
                    Exit Do
                End If
                currentIndex2 = currentIndex2 + 1
            Loop
        Catch ex As Exception
            DebugUtil.CatchException(ex)
            ' On error the run moves on to the next userList entry rather than retrying this
            ' keyword.
            DoNext2()
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' 次の処理へ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoNext3()

        Dim doc As HTMLDocument = Nothing
        Dim searchErrorKeyword As String = "このページは表示できません"

        Try
            If Button1.Enabled = True Then
                Exit Sub
            End If
            ' DoNext3 runs from a timer tick, so it reads whatever document is loaded at that
            ' moment. DoEvents lets pending browser messages finish first.
            doc = Me.WebBrowser1.Document.DomDocument
            Application.DoEvents()

            Dim title As String = doc.title
            ' A page whose title contains the browser's page-cannot-be-displayed text is reloaded
            ' from readerUrl instead of being parsed.
            If title.Contains(searchErrorKeyword) Then
                DoUrl(readerUrl)
                Exit Sub
            End If
            ' Stores the loaded address as the resume point. Its presence also turns on saving and
            ' loading of resume state.
            Dim url As String = doc.url
            My.Settings.PastUrl = url

            ' Keyword list pages are parsed only when sorted by creation. Other list pages fall
            ' through with no handoff and rely on the timer that Finally re-arms.
            If url.StartsWith("http://d.hatena.ne.jp/keywordlist?") Then
                If url.Contains("s=created") Then
                    Dim els As IHTMLElementCollection = doc.getElementsByTagName("a")
                    Dim nextSearchEl As HTMLAnchorElement = Nothing
                    Dim currentKeywordListInfo As String = ""
                    For Each el As IHTMLElement In els
                        Try
                            Dim currentEl As HTMLAnchorElement = CType(el, HTMLAnchorElement)
                            Dim currentHref As String = currentEl.href
                            Dim currentText As String = currentEl.innerText
                            If String.IsNullOrEmpty(currentHref) = False AndAlso
                                String.IsNullOrEmpty(currentText) = False Then

                                ' Only anchors whose raw HTML carries the keyword class are
                                ' harvested. The link starting with "次の20件" is kept as the
                                ' next-page address.
                                If currentEl.outerHTML.Contains("class=keyword") Then
                                    currentText = currentText.Trim()
                                    If AddKeyword(currentText, currentKeywordListInfo) = False Then
                                        Return
                                    End If
                                Else
                                    If currentText.StartsWith("次の20件") Then
                                        nextSearchEl = currentEl
                                        nextSearchUrl = currentEl.href
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' Splitting on Cr alone leaves a line feed at the start of every entry after
                    ' the first. For example, "a" CRLF "b" gives "a" and LF "b", which DoNext2b
                    ' trims.
                    currentKeywordList = currentKeywordListInfo.Trim().Split(ControlChars.Cr)
                    ' A page with a next link starts the keyword-by-keyword searches at depth 0. A
                    ' page without one is treated as the end of the list and goes back to DoNext2.
                    If nextSearchEl IsNot Nothing Then
                        kaisouIndex = 0
                        currentIndex2 = -1
                        DoNext2b()
                        Exit Sub
                    Else
                        DoNext2()
                        Exit Sub
                    End If

                End If
            Else
                ' A results page is cut to the related-searches column: past the qscolumn marker,
                ' from the first list item, up to the ad block. Each Cr-separated line is one
                ' related search.
                If url.StartsWith("http://www.bing.com/search?q=") Then
                    Dim bodyHtml As String = doc.body.innerHTML
                    Dim iIdx As Int32 = bodyHtml.IndexOf("<DIV class=qscolumn>")
                    If iIdx > 0 Then
                        bodyHtml = bodyHtml.Substring(iIdx + 26)

                        iIdx = bodyHtml.IndexOf("<LI>")
                        bodyHtml = bodyHtml.Substring(iIdx)

                        Dim iIdx2 As Int32 = bodyHtml.IndexOf("<DIV class=adB>")
                        If iIdx2 > 0 Then

                            bodyHtml = bodyHtml.Substring(0, iIdx2).Trim()

                            Dim resultLines() As String = bodyHtml.Split(ControlChars.Cr)
                            Dim resultStr As String = ""
                            For iCnt As Int32 = 0 To resultLines.Length - 1
                                Dim resultLine As String = resultLines(iCnt)
                                ' Keeps the text after the FORM=QSRE marker, strips strong and
                                ' anchor tags, and then takes the text between the first ">" and
                                ' the next "<" as the keyword.
                                resultLine = resultLine.Substring(resultLine.IndexOf("FORM=QSRE"))
                                resultLine = resultLine.Replace("<STRONG>", "")
                                resultLine = resultLine.Replace("</STRONG>", "")
                                resultLine = resultLine.Replace("</A>", "")
                                If resultLine.IndexOf(">") > 0 Then
                                    resultLine = resultLine.Split(">"c)(1)
                                End If
                                resultLine = resultLine.Split("<"c)(0)
                                ' Result iCnt is stored in slot iCnt of the current depth row.
                                ' Only eight slots exist per row.
                                subKeywordList(kaisouIndex)(iCnt) = resultLine
                                If My.Settings.DebugMode2 Then
                                    resultLine &= "," & kaisouIndex & "-" & iCnt
                                End If
                                If AddKeyword(resultLine, resultStr) = False Then
                                    Return
                                End If
                            Next
                        End If
                        ' Depth increases only while it is below Kaisou - 1, so the deepest
                        ' level's results are registered but never searched. For example, with
                        ' Kaisou 2, results saved in row 1 are not used for new searches.
                        If My.Settings.Kaisou - 1 > kaisouIndex Then
                            kaisouIndex = kaisouIndex + 1
                        End If
                    End If

                    ' Picks the next search depth-first. It takes the last non-empty entry of the
                    ' parent row, blanks it so it is not reused, and searches it. When that row is
                    ' empty it moves up a level, and at level 0 it goes to the next top-level
                    ' keyword.
                    Do While True
                        If kaisouIndex < 1 Then
                            DoNext2b()
                            Exit Sub
                        End If
                        currentIndex3 = -1
                        For i As Int32 = 0 To subKeywordList(kaisouIndex - 1).Length - 1

                            If String.IsNullOrEmpty(subKeywordList(kaisouIndex - 1)(i)) = False Then
                                currentIndex3 = i
                            End If
                        Next
                        If currentIndex3 > -1 Then
                            targetSearchKeyword = subKeywordList(kaisouIndex - 1)(CInt(currentIndex3))
                            subKeywordList(kaisouIndex - 1)(CInt(currentIndex3)) = ""
                            DoUrl(readerUrl)
                            Exit Sub
                        End If
                        kaisouIndex = kaisouIndex - 1
                    Loop

                ElseIf url.StartsWith("http://www.bing.com/") Then
                    ' On the search home page the pending keyword is typed into the query box and
                    ' submitted. With no pending keyword, the run moves on to the next keyword
                    ' instead.
                    If String.IsNullOrEmpty(targetSearchKeyword) Then
                        DoNext2b()
                        Exit Sub
                    End If

                    HtmlUtil.SetHtmlTextArea(doc, "sb_form_q", targetSearchKeyword)
                    Application.DoEvents()
                    doc.getElementById("sb_form_go").click()
                    Application.DoEvents()
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            DebugUtil.CatchException(ex)
            DoNext2b()
        Finally
            ' While the run goes on, Timer1 is re-armed on every exit path, so a page that raises no
            ' DocumentCompleted still moves the run on. A paused run leaves it off.
            If Button1.Enabled = False Then
                Timer1.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' キーワードの追加
    ''' </summary>
    ''' <param name="keyword">追加キーワード</param>
    ''' <remarks></remarks>
    Private Function AddKeyword(keyword As String, ByRef currentKeywordListInfo As String) As Boolean
        ' Blank keywords are ignored but still return True, so the caller keeps going.
        keyword = keyword.Trim()
        If String.IsNullOrEmpty(keyword) Then
            Return True
        End If

        Dim registFlg As Boolean = False

        If My.Settings.IsUnique Then
            ' With IsUnique on, a keyword is added only if no whole line of keywordList already
            ' equals it.
            If keywordList.Contains(vbCrLf & keyword & vbCrLf) = False Then
                registFlg = True
            End If
        Else
            registFlg = True
        End If

        If registFlg Then

            ' Each added keyword goes to both the full list that gets saved and the caller's
            ' per-page list, which DoNext3 later splits into currentKeywordList.
            tourokuCount = tourokuCount + 1
            keywordList &= keyword & vbCrLf
            currentKeywordListInfo &= keyword & vbCrLf

            ' From the tenth registration onwards each add rechecks the license. False tells the
            ' caller to stop parsing this page.
            If tourokuCount >= 10 Then
                If Not Ninsyou4() Then
                    Return False
                End If
                If Me.Text.Contains("【試用版】") Then
                    MessageBox.Show("試用版の使用回数制限に達しました。処理を終了します。")
                    Me.Close()
                    Return False
                End If
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' URLへ遷移
    ''' </summary>
    ''' <param name="strUrl">URL</param>
    ''' <remarks></remarks>
    Private Sub DoUrl(strUrl As String)

        ' In DebugMode2 the target keyword is recorded in angle brackets. The literal passed ByRef
        ' becomes a temporary, so only keywordList and tourokuCount change.
        If My.Settings.DebugMode2 Then
            AddKeyword("<" & targetSearchKeyword & ">", "")
        End If

        ' Timer1 is armed before navigating, so DoNext3 runs even if the page never completes. Uri
        ' throws on a malformed or empty address and skips the navigation.
        Me.Timer1.Enabled = True
        Dim OtherUrl As Uri = New Uri(strUrl)
        If WebBrowser1 IsNot Nothing AndAlso WebBrowser1.IsDisposed = False Then
            WebBrowser1.Navigate(OtherUrl)
        End If
    End Sub

    ''' <summary>
    ''' Webデータの読み込み完了
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Try
            ' Stopping and restarting resets Timer1's countdown, so the fallback runs a full
            ' interval after the latest completion.
            Me.Timer1.Stop()
            Me.Timer1.Start()
            ' Timer2 is the normal handoff once a document completes. Its tick disables it and
            ' calls DoNext3.
            Me.Timer2.Enabled = True
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 設定変更
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Form2.ShowDialog()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' ヘルプ(Space)
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            FormHelp.ShowDialog()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 処理タイマー TickTimer
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    ''' <remarks></remarks>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The page is abandoned when the timer fires first, and DoNext3 parses whatever has
            ' loaded.
            WebBrowser1.Stop()
            Timer1.Enabled = False
            DoNext3()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally
        End Try
    End Sub
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            ' Timer2 is disabled before parsing so one completion leads to one DoNext3 call.
            Timer2.Enabled = False
            DoNext3()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        Finally
        End Try
    End Sub

End Class
