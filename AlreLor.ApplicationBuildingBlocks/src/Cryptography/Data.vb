Namespace Cryptography
    ''' <summary>Bytes read and written as text (UTF-8) or as upper-case hex.</summary>
    Public Class Data
        ''' <summary>
        ''' Starts as an empty array, so Text and Hex of a new Data give an empty string; Hash and
        ''' Symmetric read and replace this field directly.
        ''' </summary>
        Friend Bytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Goes through the Text setter, so a Nothing text becomes zero bytes.
        ''' </summary>
        Public Sub New(text As String)
            Me.Text = text
        End Sub

        ''' <summary>
        ''' The caller's array is kept as it is, not copied, so later changes to it show through
        ''' Text and Hex.
        ''' </summary>
        Friend Sub New(bytes As Byte())
            Me.Bytes = bytes
        End Sub

        Public Property Text As String
            Get
                Return Encoding.UTF8.GetString(Bytes)
            End Get
            Set(value As String)
                Bytes = Encoding.UTF8.GetBytes(If(value, ""))
            End Set
        End Property

        Public Property Hex As String
            Get
                ' BitConverter joins the bytes with dashes, e.g. {10, 255} gives "0A-FF", and
                ' removing the dashes leaves "0AFF".
                Return BitConverter.ToString(Bytes).Replace("-", "")
            End Get
            Set(value As String)
                ' Only outer white space is trimmed, and lower-case digits parse too; e.g. "0aff"
                ' has length 4, so two bytes are made from "0a" = 10 and "ff" = 255, while a pair
                ' that isn't hex makes Convert.ToByte throw.
                value = If(value, "").Trim()
                If value.Length Mod 2 <> 0 Then Throw New FormatException("Hex text has an odd number of digits.")
                Dim result(value.Length \ 2 - 1) As Byte
                For i As Integer = 0 To result.Length - 1
                    result(i) = Convert.ToByte(value.Substring(i * 2, 2), 16)
                Next
                Bytes = result
            End Set
        End Property
    End Class
End Namespace
