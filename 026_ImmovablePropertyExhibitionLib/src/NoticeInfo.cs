/*
 * Value struct pairing an integer id with an untyped object payload, which callers must cast.
 */
namespace ImmovablePropertyExhibitionLib
{
    public struct NoticeInfo
    {
        public int id;
        public object data;
    }
}
