/*
 * Value struct pairing an integer code and string data with a DataType kind and integer mode.
 */
namespace ImmovablePropertyExhibitionLib
{
    public struct DataInfo
    {
        /// <summary>
        /// 序列号，用于查找状态值
        /// </summary>
        public int code;
        public string data;
        public DataType type;
        public int mode;
    }
}
