Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' Symmetric encryption of one text at a time through shared settings: set EncryptionAlgorithm,
''' Encoding and Key, then EncryptString(text) or, with Content set, DecryptString(); the result
''' is in Content. A failure returns False and leaves the reason in CryptoException.
''' The key bytes are the MD5 hash of the Key text; TripleDES runs in ECB mode with PKCS7 padding.
''' </summary>
Public Class Crypto
    Public Enum Algorithm
        TripleDES
    End Enum

    Public Enum EncodingType
        HEX
        BASE_64
    End Enum

    Public Shared EncryptionAlgorithm As Algorithm = Algorithm.TripleDES
    Public Shared Encoding As EncodingType = EncodingType.HEX
    Public Shared Key As String = ""
    Public Shared Content As String = ""
    Public Shared CryptoException As Exception

    Public Shared Function EncryptString(ByVal paText As String) As Boolean
        Try
            Dim bytes As Byte() = Transform(System.Text.Encoding.UTF8.GetBytes(paText), True)
            If Encoding = EncodingType.HEX Then
                Content = BitConverter.ToString(bytes).Replace("-", "")
            Else
                Content = Convert.ToBase64String(bytes)
            End If
            Return True
        Catch ex As Exception
            CryptoException = ex
            Return False
        End Try
    End Function

    Public Shared Function DecryptString() As Boolean
        Try
            Dim bytes As Byte()
            If Encoding = EncodingType.HEX Then
                bytes = New Byte(Content.Length \ 2 - 1) {}
                For i As Integer = 0 To bytes.Length - 1
                    bytes(i) = Convert.ToByte(Content.Substring(i * 2, 2), 16)
                Next
            Else
                bytes = Convert.FromBase64String(Content)
            End If
            Content = System.Text.Encoding.UTF8.GetString(Transform(bytes, False))
            Return True
        Catch ex As Exception
            CryptoException = ex
            Return False
        End Try
    End Function

    Public Shared Sub Clear()
        Key = ""
        Content = ""
        CryptoException = Nothing
    End Sub

    Private Shared Function Transform(ByVal paBytes As Byte(), ByVal bEncrypt As Boolean) As Byte()
        Using md5 As MD5 = MD5.Create(), des As TripleDES = TripleDES.Create()
            des.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Key))
            des.Mode = CipherMode.ECB
            des.Padding = PaddingMode.PKCS7
            Dim transformer As ICryptoTransform = If(bEncrypt, des.CreateEncryptor(), des.CreateDecryptor())
            Return transformer.TransformFinalBlock(paBytes, 0, paBytes.Length)
        End Using
    End Function
End Class
