/*
 * Contract for named background jobs: set up and run with arguments, then expose errors and JSON
 * results.
 */
using static DalteTia.LogModule;

namespace VelsaTo.Server.WorkTask
{
    public interface IBackgroundTask
    {
        YWMessage LastError { get; }
        string TaskName { get; }
        bool InitTask(object args);
        bool Work(object args);
        string GetJsonResult();
    }
}
