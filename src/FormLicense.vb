''' <summary>
''' ライセンスキーの入力
''' </summary>
Public Class FormLicense

    ''' <summary>
    ''' 表示のたびに、保存されている値を入れます
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub FormLicense_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            ' Filled only when shown, not when hidden, so each showing discards edits that a
            ' cancel left behind.
            If Me.Visible Then
                Me.TextBoxCode.Text = My.Settings.Code
                ' A stored value outside a control's range throws here; the catch logs it and the
                ' date fields below stay unfilled.
                Me.NumericUpDownYear.Value = My.Settings.birthdayYear
                Me.NumericUpDownMonth.Value = My.Settings.birthdayMonth
                Me.NumericUpDownDay.Value = My.Settings.birthdayDay
            End If
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OK: ライセンスキーと誕生日を保存して閉じます。空のキーは試用版での起動です。
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Try
            ' Trimmed, so a key of only spaces is stored as empty.
            My.Settings.Code = Me.TextBoxCode.Text.Trim()
            My.Settings.birthdayYear = CInt(Me.NumericUpDownYear.Value)
            My.Settings.birthdayMonth = CInt(Me.NumericUpDownMonth.Value)
            ' Nothing here calls My.Settings.Save, so these values change the settings in memory
            ' only; they reach user.config only when a later Save runs.
            My.Settings.birthdayDay = CInt(Me.NumericUpDownDay.Value)
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
        ' Outside the Try, so the form closes even if storing failed.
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
