Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Cifratura simmetrica dei testi salvati dal programma (account di posta, elenchi, dati).
''' La chiave TripleDES è l'MD5 della chiave data; modo ECB con riempimento PKCS7, testo UTF-8,
''' risultato in Base64. Decifrare un testo che non viene da EncryptPasswordMD5 con la stessa
''' chiave solleva un'eccezione: i chiamanti (EncryptString/DecryptString) la intercettano.
''' </summary>
Public Class EncryptDecryptClass

    Private Shared Function CreaCifrario(ByVal sChiave As String) As TripleDESCryptoServiceProvider
        Dim chiave() As Byte
        Using md5 As New MD5CryptoServiceProvider()
            chiave = md5.ComputeHash(Encoding.UTF8.GetBytes(If(sChiave, "")))
        End Using
        Dim des As New TripleDESCryptoServiceProvider()
        des.Key = chiave
        des.Mode = CipherMode.ECB
        des.Padding = PaddingMode.PKCS7
        Return des
    End Function

    Public Shared Function EncryptPasswordMD5(ByVal sTesto As String, ByVal sChiave As String) As String
        Dim dati() As Byte = Encoding.UTF8.GetBytes(If(sTesto, ""))
        Using des As TripleDESCryptoServiceProvider = CreaCifrario(sChiave)
            Using cifra As ICryptoTransform = des.CreateEncryptor()
                Return Convert.ToBase64String(cifra.TransformFinalBlock(dati, 0, dati.Length))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Un testo vuoto resta vuoto; un testo non Base64 o cifrato con un'altra chiave solleva
    ''' FormatException o CryptographicException.
    ''' </summary>
    Public Shared Function DecryptPasswordMD5(ByVal sTesto As String, ByVal sChiave As String) As String
        If String.IsNullOrEmpty(sTesto) Then Return ""
        Dim dati() As Byte = Convert.FromBase64String(sTesto)
        Using des As TripleDESCryptoServiceProvider = CreaCifrario(sChiave)
            Using decifra As ICryptoTransform = des.CreateDecryptor()
                Return Encoding.UTF8.GetString(decifra.TransformFinalBlock(dati, 0, dati.Length))
            End Using
        End Using
    End Function

End Class
