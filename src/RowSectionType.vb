''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute()> _
Public Enum RowSectionType

    '''<remarks/>
    Header

    '''<remarks/>
    Repeater

    '''<remarks/>
    Totals

    '''<remarks/>
    Others
End Enum
