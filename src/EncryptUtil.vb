Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' 暗号化ユーティリティ
''' </summary>
Public Class EncryptUtil

    ''' <summary>
    ''' Base64 の暗号文を TripleDES で復号します。鍵と IV はパスワードの SHA256 ハッシュから作ります。
    ''' </summary>
    ''' <param name="cipherText">暗号文(Base64)</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>復号した文字列。復号できないときは空文字列</returns>
    Public Shared Function DecryptString(ByVal cipherText As String, ByVal password As String) As String
        Try
            Dim hash() As Byte
            Using sha As SHA256 = SHA256.Create()
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(password))
            End Using
            Using des As TripleDES = TripleDES.Create()
                ' SHA256 gives 32 bytes: the first 24 become the TripleDES key and the remaining 8
                ' the IV, which matches the cipher's 8-byte block.
                des.Key = hash.Take(24).ToArray()
                des.IV = hash.Skip(24).ToArray()
                Dim data() As Byte = Convert.FromBase64String(cipherText)
                Using decryptor As ICryptoTransform = des.CreateDecryptor()
                    Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
                End Using
            End Using
        Catch ex As Exception
            DebugUtil.CatchException(ex)
            ' Any failure, such as text that is not Base64 or a wrong password that breaks the
            ' padding, is logged and gives an empty string, which a caller cannot tell from an
            ' empty plaintext.
            Return ""
        End Try
    End Function

End Class
