Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts strings to Base64 text and back with Rijndael in CBC mode (128-bit blocks, 256-bit key)
''' and a fixed class-level IV. EncryptString writes the text through a CryptoStream into memory and
''' Base64-encodes the bytes, and DecryptString reverses those steps, so both calls need the same
''' key. getEncryptedToken encrypts with the built-in key.
''' </summary>
Public Class Encryption

    Private Const KEY As String = "YOUR-32-CHARACTER-ENCRYPTION-KEY"
    Private Const IV = "YOUR-IV-16-CHARS"


    Public Shared Function EncryptString(ByVal strText As String, Optional ByVal key As String = KEY) As String

        ' A key shorter than 32 characters throws ArgumentOutOfRangeException here, and longer
        ' keys are cut to 32, which ASCII encodes as the 32 bytes the 256-bit key needs.
        key = key.Substring(0, 32)

        Dim rm As RijndaelManaged = CType(Rijndael.Create(), RijndaelManaged)
        Dim encrypted As String
        With rm
            .BlockSize = 128
            .FeedbackSize = 128
            .KeySize = 256
            .Mode = CipherMode.CBC
            .IV = Encoding.ASCII.GetBytes(Encryption.IV)
            .Key = Encoding.ASCII.GetBytes(key)
        End With

        Using encryptor As ICryptoTransform = rm.CreateEncryptor()
            Using ms As MemoryStream = New MemoryStream()
                Using cs As CryptoStream = New CryptoStream(ms, encryptor, CryptoStreamMode.Write)
                    Using sw As StreamWriter = New StreamWriter(cs)
                        sw.Write(strText)
                    End Using

                    ' The ciphertext is read only after the writer is disposed, which flushes the
                    ' final padded block. For example, "hello" (5 bytes) pads to 16 bytes, which
                    ' is 24 Base64 characters.
                    encrypted = Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Using

        Return encrypted
    End Function

    Public Shared Function DecryptString(ByVal strText As String, Optional ByVal key As String = KEY) As String

        ' Blank or whitespace input returns an empty string, but a null input throws on Trim.
        If strText.Trim() = "" Then Return ""

        key = key.Substring(0, 32)

        Dim rm As RijndaelManaged
        ' Input that is not valid Base64 throws FormatException before any decryption starts.
        Dim bytes As Byte() = Convert.FromBase64String(strText)
        rm = CType(Rijndael.Create(), RijndaelManaged)

        Dim decrypted As String
        With rm
            .BlockSize = 128
            .FeedbackSize = 128
            .KeySize = 256
            .Mode = CipherMode.CBC
            .IV = Encoding.ASCII.GetBytes(Encryption.IV)
            .Key = Encoding.ASCII.GetBytes(key)
        End With

        Using decryptor As ICryptoTransform = rm.CreateDecryptor()
            Using ms As MemoryStream = New MemoryStream(bytes)
                Using cs As CryptoStream = New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                    Using sr As StreamReader = New StreamReader(cs)
                        decrypted = sr.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using

        Return decrypted

    End Function

    Public Shared Function getEncryptedToken(ByVal token As String) As Object
        Return EncryptString(token, KEY)
    End Function

End Class
