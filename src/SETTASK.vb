''' <summary>
''' Task codes with explicit values 0 to 5, so reordering members keeps each number.
''' </summary>
Public Enum SETTASK
  SET_TASK_DELETE = 0
  SET_TASK_MOVE = 1
  Set_TASK_MOVE_OU = 2
  SET_TASK_AD = 3
  SET_TASK_SECURITY = 4
  SET_TASK_AD_IMPORT = 5
End Enum
