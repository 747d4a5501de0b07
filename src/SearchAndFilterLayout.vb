''' <summary>
''' Search and filter section layout: its prototype comes from Search and Filter.xml under
''' LayoutDefinition/Prototype, and it supplies the fixed buttons tab page name FilterButtons in
''' place of the base value.
''' </summary>
Public Class SearchAndFilterLayout
    Inherits BaseLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String = SharedUtils.GetCombinedPath( _
                    "LayoutDefinition", "Prototype", "Search and Filter.xml")

        Return DataLayout.GetFromXML(prototypePath)
    End Function

    Protected Overrides ReadOnly Property ButtonsTabPage As String
        Get
            Return "FilterButtons"
        End Get
    End Property

End Class
