Option Strict Off
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.LANMETEC.ENCRYPTION

    ''' <summary>
    ''' Reversible encryption of the user passwords stored in MMUSER.USER_PASSWORD: AES with the
    ''' product's fixed key, written as Base64. The same text always gives the same code.
    ''' </summary>
    Public Class Encryption
        Private ReadOnly Cipher As Aes

        Public Sub New()
            Cipher = Aes.Create()
            Cipher.Key = Encoding.ASCII.GetBytes("LANMETEC.USERKEY")
            Cipher.IV = Encoding.ASCII.GetBytes("LANMETEC.PASSWRD")
        End Sub

        Public Function EncodeEncryption(ByVal Text As String) As String
            Dim Data As Byte() = Encoding.UTF8.GetBytes(Text)
            Return Convert.ToBase64String(Cipher.CreateEncryptor().TransformFinalBlock(Data, 0, Data.Length))
        End Function

        Public Function DecodeEncryption(ByVal Code As String) As String
            Dim Data As Byte() = Convert.FromBase64String(Code)
            Return Encoding.UTF8.GetString(Cipher.CreateDecryptor().TransformFinalBlock(Data, 0, Data.Length))
        End Function
    End Class

End Namespace
