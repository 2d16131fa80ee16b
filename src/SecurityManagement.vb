Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reversible encryption of the server passwords kept in the licence server's SQLServers table:
''' AES with a key derived from the product's pass phrase, written as Base64.
''' </summary>
Public Class SecurityManagement

    Private Shared ReadOnly mSalt As Byte() = Encoding.UTF8.GetBytes("ElveNix.SQLServers")
    Private Const mPassPhrase As String = "ObraLio server password key"

    Public Function EncryptData(ByVal strPlainText As String) As String
        Using aes As Aes = createAes()
            Using encryptor As ICryptoTransform = aes.CreateEncryptor()
                ' Nothing is encrypted as an empty string, which with the default padding still
                ' gives one 16-byte block rather than empty output.
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(If(strPlainText, ""))
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(bytes, 0, bytes.Length))
            End Using
        End Using
    End Function

    Public Function DecryptData(ByVal strEncrypted As String) As String
        ' Null or empty input returns "" without decrypting.
        If String.IsNullOrEmpty(strEncrypted) Then Return ""
        Using aes As Aes = createAes()
            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                ' Text that is not Base64 makes FromBase64String throw a FormatException, which is
                ' not caught here.
                Dim bytes As Byte() = Convert.FromBase64String(strEncrypted)
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(bytes, 0, bytes.Length))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Each call derives the same key and IV from the fixed pass phrase and salt with 1000 PBKDF2
    ''' iterations, so EncryptData and DecryptData build matching transforms in any instance or run.
    ''' </summary>
    Private Shared Function createAes() As Aes
        Dim aes As Aes = Aes.Create()
        Using keyMaker As New Rfc2898DeriveBytes(mPassPhrase, mSalt, 1000)
            ' The first 32 bytes become the 256-bit key and the next 16 become the IV, both from
            ' one derivation stream; swapping these calls would change both and leave earlier
            ' ciphertext unreadable.
            aes.Key = keyMaker.GetBytes(32)
            aes.IV = keyMaker.GetBytes(16)
        End Using
        Return aes
    End Function
End Class
