''' <summary>
''' Lets callers enable or disable a property that is named by a string.
''' </summary>
Public Interface IViewProperty
  Sub SetEnabled(ByVal astrProperty As String, ByVal abValue As Boolean)

End Interface
