''' <summary>
''' Regular, bold, italic and underlined text styles and their combinations.
''' </summary>
Enum HTMLstyle
    regular
    bold
    italic
    bolditalic
    underlined
    boldunderlined
    italicunderlined
    bolditalicunderlined
End Enum
