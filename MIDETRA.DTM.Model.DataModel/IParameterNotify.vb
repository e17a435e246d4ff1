' Callbacks through which a client, named by a string, sets or edits a CParameter's value and gets
' a Boolean result back. Only SetValue takes the abForced flag.
Imports LANTAVIA.Libraries.Core
Imports LANTAVIA.Libraries.ProcessModel

Public Interface IParameterNotify
  Function SetValue(ByVal astrClient As String, _
    ByVal aParameter As CParameter, ByVal aValue As CProcessValue, _
    ByVal abForced As Boolean) As Boolean
  Function EditValue(ByVal astrClient As String, _
    ByVal aParameter As CParameter, ByVal aValue As CProcessValue) As Boolean
End Interface
