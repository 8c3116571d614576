Namespace PROCNASA.Classes
    ''' <summary>
    ''' Encryption stand-in, not the real encryption: the keys and the encrypted service credentials
    ''' are not part of this source (the code passes placeholder literals), so nothing is encrypted
    ''' or decrypted here and every call refuses.
    ''' </summary>
    Public Class CLS_Encryption

        Public Shared Function Encrypt(ByVal text As String) As String
            Throw New NotSupportedException("CLS_Encryption.Encrypt: las llaves de cifrado no forman parte de este programa.")
        End Function

        Public Shared Function AES256_Decrypt(ByVal text As String) As String
            Throw New NotSupportedException("CLS_Encryption.AES256_Decrypt: las llaves de cifrado no forman parte de este programa.")
        End Function
    End Class
End Namespace
