// Stand-in for the LANTAVIA libraries (EventLog, Core, ProcessModel) that part 005 names:
// empty types, as 005 only names them in its contracts.
namespace LANTAVIA.Libraries.EventLog
{
    public interface IEventLog { }
}

namespace LANTAVIA.Libraries.Core
{
    public interface ICloneProvider { }
}

namespace LANTAVIA.Libraries.ProcessModel
{
    public class CProcessRange { }
    public class CParameter { }
    public class CProcessValue { }
    public class CProcessDependTable { }
}
