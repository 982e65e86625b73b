''' <summary>
''' Options for Excel cell alignment (values 1 to 3) and column data kind.
''' </summary>
Public Enum ExcelAlignmentType
    Right = 1
    Left = 2
    Middle = 3
End Enum

Public Enum ExcelDataSchemaType
    OfNumber
    OfString
End Enum
