namespace VelsaTo.Pages.Tools
{
    /// <summary>
    /// 人证比对页的等待遮罩：与 LoadingUI 相同
    /// </summary>
    public class Loading2UI : LoadingUI
    {
    }
}
