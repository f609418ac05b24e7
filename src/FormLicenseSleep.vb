''' <summary>
''' 試用版の待ち時間
''' </summary>
Public Class FormLicenseSleep

    ''' <summary>
    ''' 表示のたびに、約3秒後に閉じるタイマーを動かします
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub FormLicenseSleep_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Me.Timer1.Enabled = Me.Visible
    End Sub

    ''' <summary>
    ''' 待ち時間の終了
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Me.Timer1.Enabled = False
            Me.Close()
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
    End Sub

End Class
