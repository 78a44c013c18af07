''' <summary>
''' Encrypts the texts that Commander writes into its installation file.
''' </summary>
Public Class Encriptacion

    ''' <summary>
    ''' texto encrypted with AES under a key made from clave, as Base64 text: the random IV, then the
    ''' cipher text.
    ''' </summary>
    Public Function EncriptarCipher(ByVal texto As String, ByVal clave As String) As String
        Using aes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create(),
              sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            aes.Key = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(clave))
            Using cifrador As Security.Cryptography.ICryptoTransform = aes.CreateEncryptor()
                Dim datos As Byte() = Text.Encoding.UTF8.GetBytes(texto)
                Return Convert.ToBase64String(aes.IV.Concat(cifrador.TransformFinalBlock(datos, 0, datos.Length)).ToArray())
            End Using
        End Using
    End Function

End Class
