''' <summary>
''' Three mode values, taking 0, 1 and 2 in declaration order.
''' </summary>
Public Enum Exchange_Mode
    Exchange_2003
    Exchange_2007
    Exchange_2010
End Enum
