''' <summary>
''' Option sets the box reads: which characters its filter admits, which case it forces, how many
''' decimals to format.
''' </summary>
Public Enum FilterTypes
    None = 0
    IntegerNumeric = 1
    DecimalNumeric = 2
    Hexadecimal = 3
    HexadecimalWithSpaces = 4
    AlphabetsOnly = 5
    Alphanumeric = 6
End Enum

Public Enum Cases
    Mixed
    UpperOnly
    LowerOnly
End Enum

Public Enum Precisions
    None = 0
    OneDecimal = 1
    TwoDecimal = 2
    ThreeDecimal = 3
End Enum
