' Designer layout for an empty panel, whose prototype is read from one of three XML definition
' files picked by the device size given at construction.
Imports GalvaVik.Designer.Cdf.Constants

Public Class BlankPanelLayout
    Inherits BaseLayout

    Public Sub New(ByVal dataLayout As DataLayout, ByVal layoutLocType As LayoutLocationType, ByVal deviceSize As DeviceSizeEnum)
        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    ''' <summary>
    ''' Shorter overload for callers that have no location to pass; it fixes the location to
    ''' PageLevel.
    ''' </summary>
    Public Sub New(ByVal dataLayout As DataLayout, ByVal deviceSize As DeviceSizeEnum)
        MyBase.New(dataLayout, LayoutLocationType.PageLevel, deviceSize)
    End Sub

    Public Overrides Function GetPrototype() As GalvaVik.Designer.DataLayout
        Dim layoutdefPath As String = ""
        ' Mobile and tablet each get their own file; any other device size, StandardDesktop
        ' included, falls back to "Empty Panel.xml".
        If (_deviceSize = DeviceSizeEnum.StandardMobile) Then
            layoutdefPath = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Empty Panel Mobile.xml")
        ElseIf (_deviceSize = DeviceSizeEnum.StandardTablet) Then
            layoutdefPath = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Empty Panel Tablet.xml")
        Else
            layoutdefPath = SharedUtils.GetCombinedPath("LayoutDefinition", "Prototype", "Empty Panel.xml")
        End If
        Return GalvaVik.Designer.DataLayout.GetFromXML(layoutdefPath)
    End Function
End Class
