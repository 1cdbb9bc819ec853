/*
 * Holds one identity record as strings plus fingerprint bytes. The photo is kept as a string in
 * photo, while Bitmap is the image side of that same photo. The image is cached in the private
 * bitmap field, so photo and the cache change together only when the setter is used.
 */
using Newtonsoft.Json;
using System.Diagnostics;
using System.Drawing;

namespace TinyTerminalServiceApi.DataInfo
{
    public class IdInfo
    {
        public string Name;
        public string Sex;
        public string Folk;
        public string BirthDay;
        public string ID;
        public string Address;
        public string Agency;
        public string Expire;
        public string photo;
        /// <summary>
        /// Cache for the Bitmap getter. Once filled, later direct writes to photo are not seen
        /// here.
        /// </summary>
        private Bitmap bitmap = null;

        /// <summary>
        /// Hidden from Json.NET, so serialized data carries only the photo string.
        /// </summary>
        [JsonIgnore]
        public Bitmap Bitmap
        {
            get
            {
                if (bitmap == null)
                {
                    bitmap = Tools.Base64ToBitmap(photo);
                }
                return bitmap;
            }
            set
            {
                bitmap = value;
                try
                {
                    // On an exception the message goes to Debug output, and photo keeps its
                    // previous string while bitmap already holds the new image.
                    this.photo = Tools.ToBase64(bitmap);
                }
                catch (System.Exception e)
                {
                    Debug.WriteLine(e.Message);
                }
            }
        }

        /// <summary>
        /// Counts as data only if either of the first two bytes is nonzero: {0,7} gives true, while
        /// {0,0,5} and an empty array give false.
        /// </summary>
        public bool HasFingerData() { return FingerData != null && FingerData.Length != 0 && (FingerData[0] != 0 || (FingerData.Length > 1 && FingerData[1] != 0)); }

        public byte[] FingerData;
    }
}
