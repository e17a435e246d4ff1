// Stand-in for the LANTAVIA libraries (EventLog, Core, ProcessModel) that the data model contracts
// (MIDETRA.DTM.Model.DataModel) name: empty types, as the contracts only name them.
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
