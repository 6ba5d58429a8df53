''' <summary>
''' Three status levels with implicit values 0, 1 and 2.
''' </summary>
Public Enum ErrorLevel
  Green
  Yellow
  Red
End Enum
