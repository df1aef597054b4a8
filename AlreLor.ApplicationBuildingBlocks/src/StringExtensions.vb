Imports System.Runtime.CompilerServices

Public Module StringExtensions
    ''' <summary>Breaks the text at spaces into lines of at most width characters; a longer word keeps a line of its own.</summary>
    <Extension()>
    Public Function WordWrap(text As String, width As Integer) As String
        Dim lines As New List(Of String)
        Dim line As String = ""
        For Each word As String In text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If line.Length > 0 AndAlso line.Length + 1 + word.Length > width Then
                lines.Add(line)
                line = word
            Else
                line = If(line.Length = 0, word, line & " " & word)
            End If
        Next
        If line.Length > 0 Then lines.Add(line)
        Return String.Join(Environment.NewLine, lines)
    End Function

    ''' <summary>Puts replacement in place of every one of the given characters.</summary>
    <Extension()>
    Public Function ReplaceAll(text As String, chars As Char(), replacement As String) As String
        Dim result As New StringBuilder(text.Length)
        For Each c As Char In text
            If Array.IndexOf(chars, c) >= 0 Then result.Append(replacement) Else result.Append(c)
        Next
        Return result.ToString()
    End Function
End Module
