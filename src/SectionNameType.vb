''' <summary>
''' Enumerates seven section names, numbered 0 to 6 in declaration order.
''' </summary>
Public Enum SectionNameType
    SearchandFilter
    Button
    AboveNonRepeater
    Repeater
    BelowNonRepeater
    PageButtons
    EmptyPanel
End Enum
