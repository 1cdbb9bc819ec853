/*
 * Plain value struct grouping a message string, an integer type, and a photo string.
 */
namespace ImmovablePropertyExhibitionLib
{
    public struct AutoBiopsyPassMode
    {
        public string message;// 姓名
        public int type;// 类型
        public string photo;// 头像
    }
}
