Imports System.IO
''' <summary>
''' デバッグ用ユーティリティ
''' </summary>
Public Class DebugUtil

    ''' <summary>
    ''' 例外の記録。DebugMode のときだけ、プログラムと同じフォルダーのログファイルに時刻と例外を追記します。
    ''' 何も表示しないので、/a の無人実行が止まることはありません。
    ''' </summary>
    ''' <param name="ex">例外</param>
    Public Shared Sub CatchException(ByVal ex As Exception)
        Try
            If My.Settings.DebugMode Then
                File.AppendAllText(Application.StartupPath & "\Debug.log", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & ex.ToString() & vbCrLf)
            End If
        Catch

        End Try
    End Sub

End Class
