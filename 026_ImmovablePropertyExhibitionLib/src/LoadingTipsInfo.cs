/*
 * Value struct wrapping a single Tips string; a default instance leaves Tips null.
 */
namespace ImmovablePropertyExhibitionLib
{
    public struct LoadingTipsInfo
    {
        public string Tips;
    }
}
