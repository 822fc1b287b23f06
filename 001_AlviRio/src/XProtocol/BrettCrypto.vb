Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace XProtocol

    ''' <summary>
    ''' AES encryption keyed from a password: text in, Base64 out, and back. The key and the IV are
    ''' derived from the password alone, so the same text and password always give the same output.
    ''' A failed decryption is recorded and shown once by ShowErrorMessage.
    ''' </summary>
    Public Class BrettCrypto

        Private Shared ReadOnly mSalt As Byte() = Encoding.UTF8.GetBytes("AlviRio.XProtocol.BrettCrypto")
        Private Shared mError As String

        Public Shared Function Encrypt(ByVal text As String, ByVal password As String) As String
            Using aes As Aes = CreateAes(password), encryptor As ICryptoTransform = aes.CreateEncryptor()
                Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length))
            End Using
        End Function

        Public Shared Function Decrypt(ByVal text As String, ByVal password As String) As String
            Try
                Using aes As Aes = CreateAes(password), decryptor As ICryptoTransform = aes.CreateDecryptor()
                    Dim cipher As Byte() = Convert.FromBase64String(text)
                    Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, 0, cipher.Length))
                End Using
            Catch ex As Exception
                mError = "The data could not be decrypted: " & ex.Message
                Throw
            End Try
        End Function

        Public Shared Sub Encrypt2File(ByVal text As String, ByVal password As String, ByVal path As String)
            File.WriteAllText(path, Encrypt(text, password))
        End Sub

        Public Shared Sub ShowErrorMessage()
            If mError Is Nothing Then Exit Sub
            Dim message As String = mError
            mError = Nothing
            MessageBox.Show(message, MyPasswords.AlviRio_Name)
        End Sub

        Private Shared Function CreateAes(ByVal password As String) As Aes
            Dim aes As Aes = Aes.Create()
            Using derived As New Rfc2898DeriveBytes(password, mSalt, 1000)
                aes.Key = derived.GetBytes(32)
                aes.IV = derived.GetBytes(16)
            End Using
            Return aes
        End Function

    End Class

End Namespace
