Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' AES-256 with the key it is given (the key's SHA-256 is the AES key, and that key's MD5 the IV);
''' encrypted texts go in and out as Base64.
''' </summary>
Public Class clsCryptAES
    Private _Key() As Byte
    Private _IV() As Byte

    Public Sub New(ByVal Key As String)
        Using sha As SHA256 = SHA256.Create()
            _Key = sha.ComputeHash(Encoding.UTF8.GetBytes(Key))
        End Using
        Using md5 As MD5 = MD5.Create()
            _IV = md5.ComputeHash(_Key)
        End Using
    End Sub

    Public Function Encrypting(ByVal Text As String) As String
        Using aes As Aes = CreateAes(), encryptor As ICryptoTransform = aes.CreateEncryptor()
            Dim data() As Byte = Encoding.UTF8.GetBytes(Text)
            Return Convert.ToBase64String(encryptor.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Public Function Decrypting(ByVal Text As String) As String
        Using aes As Aes = CreateAes(), decryptor As ICryptoTransform = aes.CreateDecryptor()
            Dim data() As Byte = Convert.FromBase64String(Text)
            Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>
    ''' SHA-256 of the text as hexadecimal digits.
    ''' </summary>
    Public Function Hash(ByVal Text As String) As String
        Using sha As SHA256 = SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(Text))).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' The letters and digits of the text, upper case, as four groups of five: "XXXXX-XXXXX-XXXXX-XXXXX".
    ''' </summary>
    Public Function ToStandardString(ByVal Text As String) As String
        Dim chars As New StringBuilder
        For Each c As Char In Text.ToUpperInvariant()
            If Char.IsLetterOrDigit(c) Then chars.Append(c)
        Next
        Dim groups As New List(Of String)
        For i As Integer = 0 To Math.Min(chars.Length, 20) - 1 Step 5
            groups.Add(chars.ToString(i, Math.Min(5, chars.Length - i)))
        Next
        Return String.Join("-", groups)
    End Function

    Private Function CreateAes() As Aes
        Dim aes As Aes = Aes.Create()
        aes.Key = _Key
        aes.IV = _IV
        Return aes
    End Function
End Class
