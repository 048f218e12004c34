' Stand-in for the LORVAVEX framework's reader of named launch-line arguments ("[KEY=value]").
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions

Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_ExecutableArguments
        ''' <summary>The value of the argument "[Key=value]" (or "Key=value"); Nothing when absent.</summary>
        Public Shared Function ArgumentRequest(CommandLine As ReadOnlyCollection(Of String), Key As String) As String
            For Each Argument In CommandLine
                Dim Found = Regex.Match(Argument, "^\[?" & Regex.Escape(Key) & "=(.*?)\]?$", RegexOptions.IgnoreCase)
                If Found.Success Then Return Found.Groups(1).Value
            Next
            Return Nothing
        End Function
    End Class
End Namespace
