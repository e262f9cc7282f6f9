Imports System.Runtime.CompilerServices

Namespace DocuProCommon.Core.Extensions

    ''' <summary>
    ''' Text helpers used as extension methods.
    ''' </summary>
    Public Module StringExtensions

        Private ReadOnly _invalidWindowsCharacters As Char() = "<>:""/\|?*".ToCharArray().Concat(Enumerable.Range(0, 32).Select(Function(code) ChrW(code))).ToArray()

        ''' <summary>
        ''' Replaces every character a Windows file name may not hold with the replacement.
        ''' </summary>
        <Extension()>
        Public Function ReplaceInvalidWindowsCharacters(value As String, replacement As String) As String
            Return String.Join(replacement, value.Split(_invalidWindowsCharacters))
        End Function

    End Module

End Namespace
