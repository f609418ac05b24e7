''' <summary>
''' ヘルプ
''' </summary>
Public Class FormHelp

    ''' <summary>
    ''' Fixed text that reads no setting, so it must be edited by hand whenever a setting or start
    ''' option changes; a test checks that it mentions /a.
    ''' </summary>
    Private Const HELP_TEXT As String =
        "キーワード収集ツール" & vbCrLf & vbCrLf &
        "はてなキーワードの一覧(新しい順)を1ページずつたどり、各キーワードをキーワードファイルに追加します。" &
        "続けて各キーワードを Bing で検索し、関連検索のキーワードを、設定した階層数まで順に追加します。" & vbCrLf & vbCrLf &
        "■ボタン" & vbCrLf &
        "設定変更: 設定画面を開きます。" & vbCrLf &
        "ヘルプ: この画面を開きます。" & vbCrLf &
        "実行/再開: 収集を始めます。一時中止したところから再開します。" & vbCrLf &
        "一時中止: 次のページで止め、進み具合を保存します。終了して次に起動したときも再開できます。" & vbCrLf & vbCrLf &
        "■設定" & vbCrLf &
        "キーワードファイル: 出力先(Shift-JIS、1行に1キーワード)。空欄ならプログラムと同じフォルダーの Keyword.txt です。" & vbCrLf &
        "ファイルにあるキーワードに追加する: オフなら、ファイルの内容を読まずに書き直します。" & vbCrLf &
        "ファイルにあるキーワードは追加しない: 重複したキーワードを追加しません。" & vbCrLf &
        "関連検索の階層数: 関連検索をたどる深さです。0 なら検索しません。" & vbCrLf &
        "読み込み待ち(ミリ秒): ページの読み込みを待つ5秒に足す時間です。次の起動から有効です。" & vbCrLf &
        "終了時にメッセージを表示する: 処理の終わりに「処理が終了しました」を表示します。" & vbCrLf &
        "検索したキーワードも<>付きで出力する: 検索したキーワードを <> で囲んでファイルにも書きます。" & vbCrLf & vbCrLf &
        "■起動オプション" & vbCrLf &
        "/a: 起動すると自動で実行/再開します。"

    ''' <summary>
    ''' フォームの読み込み
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub FormHelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load runs once per form instance, before it is first shown, so each new instance gets
        ' the text.
        Me.TextBoxHelp.Text = HELP_TEXT
    End Sub

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    ''' <param name="sender">イベントの発生先オブジェクト</param>
    ''' <param name="e">イベント発生時のイベント情報</param>
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        ' Closing only dismisses the form; help changes nothing.
        Me.Close()
    End Sub

End Class
