/*
 * Maps UI display kinds to numbers, with extra names aliasing Label and Hyperlink.
 */
namespace VelsaTo.Common.Windows
{
    public enum ShowTypeEnum
    {
        Label = 1,
        Button = 2,
        Hyperlink = 3,
        Other = 666,
        // 其他页面的叫法：文字、可点击的链接
        None = Label,
        Text = Label,
        TEXT_INFO = Label,
        Link = Hyperlink,
        COLOR_INFO = Hyperlink
    }
}
