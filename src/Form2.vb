''' <summary>
''' 設定変更
''' </summary>
Public Class Form2

    ''' <summary>
    ''' 表示のたびに、現在の設定を入れます
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub Form2_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            ' VisibleChanged fires on hiding as well as showing; loading only when visible means
            ' each opening shows the stored values, so edits left by a cancel are gone.
            If Me.Visible Then
                Me.TextBoxFilePath.Text = My.Settings.FilePath
                Me.CheckBoxIsAddUrlList.Checked = My.Settings.IsAddUrlList
                Me.CheckBoxIsUnique.Checked = My.Settings.IsUnique
                ' A stored value outside the control's Minimum–Maximum makes this assignment
                ' throw; the catch logs it and the controls below keep whatever they held.
                Me.NumericUpDownKaisou.Value = My.Settings.Kaisou
                Me.NumericUpDownDocumentReadTimer.Value = My.Settings.DocumentReadTimer
                Me.CheckBoxShowProcessEndMessage.Checked = My.Settings.ShowProcessEndMessage
                Me.CheckBoxDebugMode2.Checked = My.Settings.DebugMode2
            End If
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OK: 設定を保存して閉じます
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Try
            ' A path of only spaces is stored as empty.
            My.Settings.FilePath = Me.TextBoxFilePath.Text.Trim()
            My.Settings.IsAddUrlList = Me.CheckBoxIsAddUrlList.Checked
            My.Settings.IsUnique = Me.CheckBoxIsUnique.Checked
            My.Settings.Kaisou = CInt(Me.NumericUpDownKaisou.Value)
            My.Settings.DocumentReadTimer = CInt(Me.NumericUpDownDocumentReadTimer.Value)
            My.Settings.ShowProcessEndMessage = Me.CheckBoxShowProcessEndMessage.Checked
            My.Settings.DebugMode2 = Me.CheckBoxDebugMode2.Checked
            ' The settings above are already changed in memory, so if Save throws they still hold
            ' for the rest of this run, though not for the next start.
            My.Settings.Save()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
        ' Outside the Try, so the dialog closes even when saving failed.
        Me.Close()
    End Sub

    ''' <summary>
    ''' キャンセル: 何も変えずに閉じます
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

End Class
