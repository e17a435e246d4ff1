' Extends IControlingDepend with read-only access to a function argument and its dependency table.
Imports LANTAVIA.Libraries.ProcessModel


Public Interface IPrivateFunctionArg
  Inherits IControlingDepend

  ReadOnly Property FuncArgument() As IFunctionArgumentEx
  ReadOnly Property Dependences() As CProcessDependTable


End Interface
