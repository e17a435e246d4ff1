''' <summary>
''' Read-only string descriptors: a type, a kind, and arrays of domains and domain values.
''' </summary>
Public Interface IParamSemanticDesc

  ReadOnly Property Type() As String
  ReadOnly Property Kind() As String
  ReadOnly Property Domains() As String()
  ReadOnly Property DomainValues() As String()

End Interface
