''' <summary>
''' Logging levels None, Normal and debugging, valued 0 to 2.
''' </summary>
Public Enum Logging_Mode
  None
  Normal
  debugging
End Enum
