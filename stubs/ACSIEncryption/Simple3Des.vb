' Stand-in for ACSIEncryption: Triple DES encryption of a text, with key and IV derived from a hash
' of the key string, Base64 out.
Imports System.Security.Cryptography
Imports System.Text

Public Class Simple3Des
    Private ReadOnly TripleDes As New TripleDESCryptoServiceProvider

    Public Sub New(key As String)
        TripleDes.Key = Derive(key, TripleDes.KeySize \ 8)
        TripleDes.IV = Derive(key, TripleDes.BlockSize \ 8)
    End Sub

    Private Shared Function Derive(key As String, length As Integer) As Byte()
        Using sha As New SHA256Managed
            Dim hash = sha.ComputeHash(Encoding.Unicode.GetBytes(key))
            ReDim Preserve hash(length - 1)
            Return hash
        End Using
    End Function

    Public Function EncryptData(plaintext As String) As String
        Dim plainBytes = Encoding.Unicode.GetBytes(plaintext)
        Using encryptor = TripleDes.CreateEncryptor
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(plainBytes, 0, plainBytes.Length))
        End Using
    End Function
End Class
