''' <summary>
''' Int32-backed origin of a value: initial (0), dataset (1) or device (2).
''' </summary>
Public Enum ParameterSource As Int32
  Initial = 0
  Dataset = 1
  Device = 2
End Enum
