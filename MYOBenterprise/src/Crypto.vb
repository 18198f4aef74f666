Imports System.Security.Cryptography

''' <summary>
''' Encrypts the passwords kept in the INI file and the registry. The text is encrypted with a key
''' derived from the key string and written as Base64, so the INI file can hold it.
''' </summary>
Public Module Crypto

    Private Function keyedAlgorithm(ByVal key As String) As TripleDESCryptoServiceProvider
        Dim hash As Byte() = New MD5CryptoServiceProvider().ComputeHash(System.Text.Encoding.UTF8.GetBytes(key))
        Return New TripleDESCryptoServiceProvider With {.Key = hash, .Mode = CipherMode.ECB}
    End Function

    Public Function Encrypt(ByVal text As String, ByVal key As String) As String
        Dim plain As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
        Return Convert.ToBase64String(keyedAlgorithm(key).CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length))
    End Function

    Public Function Decrypt(ByVal text As String, ByVal key As String) As String
        ' An empty setting (a new settings file, a company section holding only the sync options) is no password.
        If text = "" Then Return ""
        Dim cipher As Byte() = Convert.FromBase64String(text)
        Return System.Text.Encoding.UTF8.GetString(keyedAlgorithm(key).CreateDecryptor().TransformFinalBlock(cipher, 0, cipher.Length))
    End Function

End Module
