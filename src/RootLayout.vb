''' <summary>
''' Root layout whose prototype depends on the base IsMaster flag: a master page reads Master Page
''' Root.xml and any other page reads Standard Page Root.xml, both under LayoutDefinition/Prototype.
''' </summary>
Public Class RootLayout
    Inherits BaseLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Public Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String
        ' IsMaster is read on each call, so the prototype follows the flag's value at the moment
        ' GetPrototype runs.
        If Me.IsMaster Then
            prototypePath = SharedUtils.GetCombinedPath( _
                "LayoutDefinition", "Prototype", "Master Page Root.xml")

            Return DataLayout.GetFromXML(prototypePath)
        Else
            prototypePath = SharedUtils.GetCombinedPath( _
                "LayoutDefinition", "Prototype", "Standard Page Root.xml")

            Return DataLayout.GetFromXML(prototypePath)
        End If
    End Function

End Class
