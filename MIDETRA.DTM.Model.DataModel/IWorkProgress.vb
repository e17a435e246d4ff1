''' <summary>
''' Progress reporting for keyed work: numeric progress and phase, messages with a progress value,
''' and a final success flag.
''' </summary>
Public Interface IWorkProgress

  Property Progress() As Int32
  Sub SetMessage(ByVal anProgress As Integer, ByVal astrErrorMsg As String)
  Property Phase() As Int32
  ReadOnly Property [Key]() As String
  Sub Finished(ByVal abSucceeded As Boolean)

End Interface
