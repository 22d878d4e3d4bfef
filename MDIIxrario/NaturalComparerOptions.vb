''' <summary>
''' Option bits for natural comparison, where Default and None both equal zero.
''' </summary>
<Flags>
Public Enum NaturalComparerOptions
    None = 0
    RomanNumbers = 1
    [Default] = 0
End Enum
