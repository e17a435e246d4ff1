' Contract for an object with a name and a process range, which can clone itself through a
' supplied clone provider.
Imports LANTAVIA.Libraries.Core
Imports LANTAVIA.Libraries.ProcessModel

Public Interface IParamRangeDepend

  ReadOnly Property Range() As CProcessRange
  ReadOnly Property Name() As String

  Function SelfClone(ByVal aProvider As ICloneProvider) As IParamRangeDepend

End Interface
