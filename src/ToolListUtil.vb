Imports System.IO
''' <summary>
''' ツール一覧ファイルのユーティリティ
''' </summary>
Public Class ToolListUtil

    ''' <summary>
    ''' プログラムと同じフォルダーのツール一覧ファイル(1行に1パス)に、このプログラムのパスを書き込みます。
    ''' 一覧を読む側は、処理が終わっていないツールを知ることができます。
    ''' </summary>
    ''' <param name="isAdd">True:パスを1つだけ追加、False:パスを削除</param>
    Public Shared Sub WriteToolListFilePath(ByVal isAdd As Boolean)
        Try
            Dim listPath As String = Application.StartupPath & "\ToolList.txt"
            Dim toolPath As String = Application.ExecutablePath
            Dim paths As New List(Of String)
            If File.Exists(listPath) Then
                ' Blank lines and every line equal to this program's path are dropped, so adding
                ' twice still leaves one entry and removing clears all copies.
                paths.AddRange(File.ReadAllLines(listPath).Where(Function(p) p.Trim() <> "" AndAlso p <> toolPath))
            End If
            If isAdd Then
                paths.Add(toolPath)
            End If
            ' The file is rewritten whole and created if missing; removing the last path leaves an
            ' empty file.
            File.WriteAllLines(listPath, paths)
        Catch ex As Exception
            DebugUtil.CatchException(ex)
        End Try
    End Sub

End Class
