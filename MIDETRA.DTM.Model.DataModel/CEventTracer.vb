' Abstract base class that declares the IEventLog implementation and adds no members of its own.
Imports LANTAVIA.Libraries.EventLog

Public MustInherit Class CEventTracer
  Implements IEventLog

End Class
