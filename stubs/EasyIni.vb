' Stand-in for EasyIni, an ini-file reader that no registry serves: one shared function that reads
' a value from the [section] key=value lines of a file.
Imports System.IO

Namespace EasyIni

    Public Class ConfigFile

        ''' <summary>
        ''' The value of pKey in [pSection] of the file pPath, or Nothing where there is none.
        ''' </summary>
        Public Shared Function GetValue(ByVal pPath As String, ByVal pSection As String, ByVal pKey As String) As String
            Dim vSection As String = ""
            For Each vLine As String In File.ReadAllLines(pPath)
                Dim vText As String = vLine.Trim()
                Dim vEqual As Integer = vText.IndexOf("="c)
                If vText.StartsWith("[") AndAlso vText.EndsWith("]") Then
                    vSection = vText.Substring(1, vText.Length - 2).Trim()
                ElseIf vEqual > 0 AndAlso String.Equals(vSection, pSection, StringComparison.OrdinalIgnoreCase) AndAlso
                       String.Equals(vText.Substring(0, vEqual).Trim(), pKey, StringComparison.OrdinalIgnoreCase) Then
                    Return vText.Substring(vEqual + 1).Trim()
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
