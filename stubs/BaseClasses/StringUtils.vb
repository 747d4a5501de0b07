' Stand-in for the maker's BaseClasses library, which can't be had here: only the members that
' the layout library calls.
Namespace Utils

    Public Class StringUtils

        ''' <summary>
        ''' Compares two strings culture-invariantly, ignoring case when asked.
        ''' </summary>
        Public Shared Function InvariantEquals(ByVal a As String, ByVal b As String, ByVal ignoreCase As Boolean) As Boolean
            Return String.Compare(a, b, ignoreCase, System.Globalization.CultureInfo.InvariantCulture) = 0
        End Function

        ''' <summary>
        ''' Upper-cases a string culture-invariantly.
        ''' </summary>
        Public Shared Function InvariantUCase(ByVal s As String) As String
            Return s.ToUpperInvariant()
        End Function

    End Class

End Namespace
