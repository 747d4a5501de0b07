''' <summary>
''' Record panel section layout that passes its arguments straight to BaseLayout and builds its
''' prototype from Record Panel.xml under LayoutDefinition/Prototype with DataLayout.GetFromXML.
''' </summary>
Public Class RecordPanelLayout
    Inherits BaseLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String = SharedUtils.GetCombinedPath( _
                    "LayoutDefinition", "Prototype", "Record Panel.xml")

        Return DataLayout.GetFromXML(prototypePath)
    End Function
End Class
