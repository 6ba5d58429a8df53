''' <summary>
''' Three domain kinds with implicit values 0, 1 and 2.
''' </summary>
Public Enum Domain_Type
  DOMAIN_2K_NATIVE
  DOMAIN_2K_MIXED
  DOMAIN_WinNT
End Enum
