/*
 * Holds a face result with two scores and a photo string, which GetPhoto converts to a Bitmap
 * through Tools.Base64ToBitmap on every call.
 */
using System.Drawing;

namespace TinyTerminalServiceApi.DataInfo
{
    public class FaceInfo
    {
        public int FaceScore;
        public int Score;
        public string FacePhoto;
        public Bitmap GetPhoto() { return Tools.Base64ToBitmap(FacePhoto); }
    }
}
