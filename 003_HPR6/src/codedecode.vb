''' <summary>
''' Encryption of stored texts (subscriptions, licence file, access token) with the program's own
''' key; it hands on to Encryption.
''' </summary>
Friend Module codedecode
    Friend Function Encrypt(ByVal text As String) As String
        Return Encryption.EncryptString(text)
    End Function

    Friend Function Decrypt(ByVal text As String) As String
        Return Encryption.DecryptString(text)
    End Function
End Module
