''' <summary>
''' HTML 操作ユーティリティ
''' </summary>
Public Class HtmlUtil

    ''' <summary>
    ''' 指定した id の入力欄に文字列を入れます。フォームの送信でその値が送られます。
    ''' </summary>
    ''' <param name="doc">ドキュメント</param>
    ''' <param name="id">入力欄の id</param>
    ''' <param name="text">入力する文字列</param>
    Public Shared Sub SetHtmlTextArea(ByVal doc As mshtml.HTMLDocument, ByVal id As String, ByVal text As String)
        doc.getElementById(id).innerText = text
    End Sub

End Class
