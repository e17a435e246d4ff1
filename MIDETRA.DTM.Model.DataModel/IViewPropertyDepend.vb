''' <summary>
''' Exposes one read-only string that names a property.
''' </summary>
Public Interface IViewPropertyDepend

  ReadOnly Property [Property]() As String

End Interface
