''' <summary>
''' Five edit categories, numbered 0 to 4 in declaration order.
''' </summary>
Public Enum Edit_List
  W2k_properties
  mail_properties
  Variables
  custom_properties
  WTS_properties
End Enum
