Imports System.Xml.Serialization
Imports GalvaVik.Designer.Cdf

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute()> _
Public Enum LayoutType

    '''<remarks/>
    PanelHeader

    '''<remarks/>
    SearchAndFilter

    '''<remarks/>
    PanelButton

    '''<remarks/>
    RecordGrid

    '''<remarks/>
    TableGridRegular

    '''<remarks/>
    TableGridScrolling

    '''<remarks/>
    TableGridGallery

    '''<remarks/>
    TableGridGalleryWithScrolling

    '''<remarks/>
    RecordPanel

    '''<remarks/>
    TablePanel

    '''<remarks/>
    Panel

    '''<remarks/>
    BlankPanel

    '''<remarks/>
    PageButton

    '''<remarks/>
    RootLayout
End Enum
