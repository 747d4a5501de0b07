Namespace Cdf

    ''' <summary>
    ''' Constants shared by the layout handlers.
    ''' </summary>
    Public Class Constants

        ''' <summary>
        ''' The device size a layout targets.
        ''' </summary>
        Public Enum DeviceSizeEnum
            Web
            Mobile
            Tablet
            StandardDesktop
            StandardMobile
            StandardTablet
        End Enum

    End Class

End Namespace
