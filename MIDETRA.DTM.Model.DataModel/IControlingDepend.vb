''' <summary>
''' A dependency that controls others; IPrivateFunctionArg inherits it.
''' </summary>
Public Interface IControlingDepend

End Interface
