Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace CRCryptographyServices

    ''' <summary>
    ''' Encrypts and decrypts the strings the product stores (user passwords, licence and scheme
    ''' fields). AES in CBC mode; the key is derived from the pass phrase (PBKDF2), every
    ''' encrypted string carries its own random IV in front and is written as Base64 text.
    ''' </summary>
    Public Class Crypto

        Private Shared ReadOnly m_Salt As Byte() = Encoding.UTF8.GetBytes("CREncryption.CRCryptographyServices")
        Private Const m_Iterations As Integer = 1000
        Private m_Key As Byte()

        Public Sub New(ByVal passPhrase As String)
            If passPhrase Is Nothing Then passPhrase = ""
            Using kdf As New Rfc2898DeriveBytes(passPhrase, m_Salt, m_Iterations)
                m_Key = kdf.GetBytes(32)
            End Using
        End Sub

        Public Function EncryptString(ByVal plainText As String) As String
            If plainText Is Nothing Then plainText = ""
            Using alg As Aes = Aes.Create()
                alg.Key = m_Key
                alg.GenerateIV()
                Using ms As New MemoryStream()
                    ms.Write(alg.IV, 0, alg.IV.Length)
                    Using cs As New CryptoStream(ms, alg.CreateEncryptor(), CryptoStreamMode.Write)
                        Dim data As Byte() = Encoding.UTF8.GetBytes(plainText)
                        cs.Write(data, 0, data.Length)
                        cs.FlushFinalBlock()
                    End Using
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Function

        ''' <summary>Throws a CryptographicException or FormatException when the text was not
        ''' made by EncryptString with the same pass phrase.</summary>
        Public Function DecryptString(ByVal encryptedText As String) As String
            If String.IsNullOrEmpty(encryptedText) Then Return ""
            Dim data As Byte() = Convert.FromBase64String(encryptedText.Trim())
            Using alg As Aes = Aes.Create()
                Dim iv(alg.BlockSize \ 8 - 1) As Byte
                If data.Length <= iv.Length Then Throw New CryptographicException("Encrypted text is too short.")
                Array.Copy(data, iv, iv.Length)
                alg.Key = m_Key
                alg.IV = iv
                Using ms As New MemoryStream(data, iv.Length, data.Length - iv.Length)
                    Using cs As New CryptoStream(ms, alg.CreateDecryptor(), CryptoStreamMode.Read)
                        Using sr As New StreamReader(cs, Encoding.UTF8)
                            Return sr.ReadToEnd()
                        End Using
                    End Using
                End Using
            End Using
        End Function

    End Class

End Namespace
