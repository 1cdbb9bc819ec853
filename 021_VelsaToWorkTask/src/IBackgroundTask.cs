using DalteTia.LogModule;
namespace VelsaTo.WorkTask
{
    /// <summary>
    /// 后台任务接口
    /// </summary>
    public interface IBackgroundTask
    {        
        /// <summary>
        /// 最近的报错信息
        /// </summary>
        YWMessage LastError { get; }

        /// <summary>
        /// 任务名称
        /// </summary>
        string TaskName { get; }

        /// <summary>
        /// 初始化
        /// </summary>
        /// <param name="args">初始化参数</param>
        /// <returns>初始化成功否</returns>
         bool InitTask(object args);
        /// <summary>
        /// 执行任务
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        bool Work(object args);

        /// <summary>
        /// 获取Json结果
        /// </summary>
        /// <returns></returns>
        string GetJsonResult();
    }
}
