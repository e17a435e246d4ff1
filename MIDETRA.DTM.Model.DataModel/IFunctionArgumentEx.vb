''' <summary>
''' The function argument of the data model, as IPrivateFunctionArg hands it on.
''' </summary>
Public Interface IFunctionArgumentEx
  Inherits MIDETRA.DTM.PrivateFunctions.IFunctionArgument

End Interface
