' Stand-in for the Internet Explorer WebBrowser control. Mono's own WebBrowser never loads a page and its
' Document.DomDocument throws, so this class, declared in source, takes its place for the compiler without
' a change to Form1.Designer.vb. It loads a page with HttpWebRequest through the default proxy (Mono reads
' http_proxy), hands it on as the mshtml stand-in, and shows only the address and the title of the page.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace Global.System.Windows.Forms

    ''' <summary>
    ''' ブラウザー
    ''' </summary>
    Public Class WebBrowser
        Inherits Control

        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler

        Public Property ScriptErrorsSuppressed As Boolean

        ''' <summary>
        ''' 読み込んだドキュメント(まだなければ Nothing)
        ''' </summary>
        Public ReadOnly Property Document As HtmlDocument

        ''' <summary>
        ''' 移動のたびに進む番号。Stop や次の移動のあとに届いた古いページは捨てます。
        ''' </summary>
        Private navigation As Integer

        ''' <summary>
        ''' 移動: IE と同じく待たずに戻り、読み込みが終わると UI スレッドで DocumentCompleted を起こします。
        ''' </summary>
        Public Sub Navigate(ByVal url As Uri)
            Dim id As Integer = Interlocked.Increment(navigation)
            ThreadPool.QueueUserWorkItem(Sub() Load(url, id))
        End Sub

        Public Sub [Stop]()
            Interlocked.Increment(navigation)
        End Sub

        Private Sub Load(ByVal url As Uri, ByVal id As Integer)
            Dim finalUrl As String = url.AbsoluteUri
            Dim text As String
            Try
                Using response As HttpWebResponse = CType(WebRequest.Create(url).GetResponse(), HttpWebResponse)
                    finalUrl = response.ResponseUri.AbsoluteUri
                    Dim charset As String = If(response.ContentType.Contains("charset"), response.CharacterSet, "utf-8")
                    Using reader As New StreamReader(response.GetResponseStream(), Encoding.GetEncoding(charset))
                        text = reader.ReadToEnd()
                    End Using
                End Using
            Catch ex As Exception
                ' IE のエラーページと同じタイトル。DoNext3 はこれを見て読み直します。
                text = "<html><head><title>このページは表示できません</title></head><body></body></html>"
            End Try
            Dim page As New HtmlDocument(New mshtml.HTMLDocument(Me, finalUrl, text))
            Try
                BeginInvoke(Sub()
                                If id = navigation AndAlso Not IsDisposed Then
                                    _Document = page
                                    Invalidate()
                                    RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(New Uri(finalUrl)))
                                End If
                            End Sub)
            Catch ex As InvalidOperationException
                ' 閉じたフォーム
            End Try
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Document IsNot Nothing Then
                e.Graphics.DrawString(Document.DomDocument.url & vbCrLf & Document.DomDocument.title, Font, Brushes.Black, 4, 4)
            End If
        End Sub

        ''' <summary>
        ''' IE の HtmlDocument のうち、DOM を渡す部分
        ''' </summary>
        Public Class HtmlDocument

            Public ReadOnly Property DomDocument As mshtml.HTMLDocument

            Friend Sub New(ByVal domDocument As mshtml.HTMLDocument)
                Me.DomDocument = domDocument
            End Sub

        End Class

    End Class

End Namespace
