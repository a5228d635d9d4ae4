''' <summary>
''' Renames one class in XML text, one line at a time. The constructor compiles three patterns from
''' its second argument. EvolveLine rewrites each matching line to use the first argument, applying
''' the three patterns once each in a fixed order, so each rewrite feeds the next.
''' </summary>
Public Class XMLClassEvolver

    Private SingleInstanceRegex As Text.RegularExpressions.Regex
    Private ListInstanceRegex As Text.RegularExpressions.Regex
    Private GenericListInstanceRegex As Text.RegularExpressions.Regex

    ''' <summary>
    ''' Argument order is new name then old, so RenameClasses' ("FuelSource_v1", "FuelSource") turns
    ''' FuelSource into FuelSource_v1.
    ''' </summary>
    Sub New(NewClassName As String, OldClassName As String)
        SingleInstanceRegex = CompileRenameClassRegex(OldClassName)
        ListInstanceRegex = CompileRenameListClassRegex(OldClassName)
        GenericListInstanceRegex = CompileRenameGenericListClassRegex(OldClassName)

        Me.OldInstanceName = OldClassName
        Me.NewInstanceName = NewClassName
    End Sub

    Private Function CompileRenameClassRegex(ClassName As String) As Text.RegularExpressions.Regex

        ' Matches a tag named exactly ClassName followed by whitespace, '|' or '>'. Because the
        ' prefix is greedy, only the last such tag on a line is renamed.
        Return New Text.RegularExpressions.Regex($"(.*<\/?){ClassName}([\s|>].*)", Text.RegularExpressions.RegexOptions.Compiled)

    End Function

    Private Function CompileRenameListClassRegex(ClassName As String) As Text.RegularExpressions.Regex
        ' Plural form: <FuelSources> matches, but <FuelSourcesList> does not, since a letter
        ' follows the s.
        Return New Text.RegularExpressions.Regex($"(.*<\/?){ClassName}s((?![A-Za-z]).*)", Text.RegularExpressions.RegexOptions.Compiled)
    End Function
    Private Function CompileRenameGenericListClassRegex(ClassName As String) As Text.RegularExpressions.Regex
        ' Type attribute form on System or Member tags, replacing the name after the last dot
        ' before the closing quote.
        Return New Text.RegularExpressions.Regex($"(.*<(?:System|Member) __TYPE__="".*\.){ClassName}("".*)", Text.RegularExpressions.RegexOptions.Compiled)
    End Function
    Public Function EvolveLine(line As String) As String

        If Not line.Contains(OldInstanceName) Then Return line

        If SingleInstanceRegex.IsMatch(line) Then
            Dim match = SingleInstanceRegex.Match(line)
            line = match.Groups(1).Value & NewInstanceName & match.Groups(2).Value
        End If

        If ListInstanceRegex.IsMatch(line) Then
            Dim match = ListInstanceRegex.Match(line)
            line = $"{match.Groups(1).Value}{NewInstanceName}s{match.Groups(2).Value}"
        End If

        If GenericListInstanceRegex.IsMatch(line) Then
            Dim match = GenericListInstanceRegex.Match(line)
            line = $"{match.Groups(1).Value}{NewInstanceName}{match.Groups(2).Value}"
        End If

        Return line
    End Function

    Private Property OldInstanceName As String
    Private Property NewInstanceName As String

End Class
