Namespace Cryptography
    ''' <summary>A digest of Data.</summary>
    Public Class Hash
        Public Enum Provider
            MD5
        End Enum

        Public Sub New(provider As Provider)
        End Sub

        ''' <summary>
        ''' Returns the 16-byte MD5 digest of the raw bytes as new Data, so its Hex has 32
        ''' upper-case digits.
        ''' </summary>
        Public Function Calculate(data As Data) As Data
            Using algorithm = Global.System.Security.Cryptography.MD5.Create()
                Return New Data(algorithm.ComputeHash(data.Bytes))
            End Using
        End Function
    End Class
End Namespace
