''' <summary>
''' Helpers shared by the layout handlers.
''' </summary>
Public Class SharedUtils

    ''' <summary>
    ''' Returns the path of the given parts under the folder that holds this assembly.
    ''' </summary>
    Public Shared Function GetCombinedPath(ByVal ParamArray parts() As String) As String
        Dim folder As String = System.IO.Path.GetDirectoryName(GetType(SharedUtils).Assembly.Location)
        Return System.IO.Path.Combine(folder, System.IO.Path.Combine(parts))
    End Function

    ''' <summary>
    ''' True when the user-scoped setting ModernFamily is set.
    ''' </summary>
    Public Shared Function IsModernFamily() As Boolean
        Return My.Settings.ModernFamily
    End Function

End Class
