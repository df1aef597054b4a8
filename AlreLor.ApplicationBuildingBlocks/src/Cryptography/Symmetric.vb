Namespace Cryptography
    ''' <summary>
    ''' Symmetric encryption with a key given as text. The cipher key (and the default initialisation
    ''' vector) come from the SHA-256 of the key; without the default vector a random one is made for
    ''' each Encrypt and put in front of the result.
    ''' </summary>
    Public Class Symmetric
        Public Enum Provider
            TripleDES
        End Enum

        ''' <summary>
        ''' With True, the same key and text always encrypt to the same bytes, because the IV comes
        ''' from the key; with False the output begins with a fresh 8-byte IV.
        ''' </summary>
        Private ReadOnly m_UseDefaultInitializationVector As Boolean

        ''' <summary>
        ''' CreateAlgorithm reads these bytes on every Encrypt and Decrypt, so a change to Key.Text
        ''' takes effect on the next call.
        ''' </summary>
        Public ReadOnly Property Key As New Data

        Public Sub New(provider As Provider, useDefaultInitializationVector As Boolean)
            m_UseDefaultInitializationVector = useDefaultInitializationVector
        End Sub

        Public Function Encrypt(data As Data) As Data
            Using algorithm = CreateAlgorithm()
                ' GenerateIV replaces the key-derived IV that CreateAlgorithm set.
                If Not m_UseDefaultInitializationVector Then algorithm.GenerateIV()
                Using encryptor = algorithm.CreateEncryptor()
                    Dim cipher As Byte() = encryptor.TransformFinalBlock(data.Bytes, 0, data.Bytes.Length)
                    If m_UseDefaultInitializationVector Then Return New Data(cipher)
                    ' The layout is the IV followed by the cipher; e.g. 19 plain bytes pad to 24
                    ' cipher bytes, and with the 8-byte IV the result is 32 bytes.
                    Dim result(algorithm.IV.Length + cipher.Length - 1) As Byte
                    algorithm.IV.CopyTo(result, 0)
                    cipher.CopyTo(result, algorithm.IV.Length)
                    Return New Data(result)
                End Using
            End Using
        End Function

        ''' <summary>Empty data decrypts to empty data.</summary>
        Public Function Decrypt(data As Data) As Data
            ' Returns before TransformFinalBlock is reached. Encrypting empty data gives one
            ' 8-byte padding block, not empty data.
            If data.Bytes.Length = 0 Then Return New Data
            Using algorithm = CreateAlgorithm()
                Dim start As Integer = 0
                If Not m_UseDefaultInitializationVector Then
                    ' BlockSize is in bits: TripleDES's 64 gives an 8-byte IV taken from the
                    ' front, and the cipher text starts right after it.
                    Dim iv(algorithm.BlockSize \ 8 - 1) As Byte
                    Array.Copy(data.Bytes, iv, iv.Length)
                    algorithm.IV = iv
                    start = iv.Length
                End If
                Using decryptor = algorithm.CreateDecryptor()
                    ' With a wrong key this usually throws CryptographicException on bad padding,
                    ' but it can also return other bytes.
                    Return New Data(decryptor.TransformFinalBlock(data.Bytes, start, data.Bytes.Length - start))
                End Using
            End Using
        End Function

        Private Function CreateAlgorithm() As Global.System.Security.Cryptography.SymmetricAlgorithm
            Dim digest As Byte()
            Using sha = Global.System.Security.Cryptography.SHA256.Create()
                ' The 32-byte digest supplies everything: bytes 0 to 23 become the 24-byte
                ' TripleDES key, and bytes 24 to 31 become the default IV.
                digest = sha.ComputeHash(Key.Bytes)
            End Using
            Dim algorithm = Global.System.Security.Cryptography.TripleDES.Create()
            Dim cipherKey(23) As Byte, iv(7) As Byte
            Array.Copy(digest, 0, cipherKey, 0, 24)
            Array.Copy(digest, 24, iv, 0, 8)
            algorithm.Key = cipherKey
            algorithm.IV = iv
            Return algorithm
        End Function
    End Class
End Namespace
