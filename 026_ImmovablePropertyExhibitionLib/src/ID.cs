/*
 * Defines an abstract identity-card reader, the Info record that its Read returns, and LibInfo,
 * which locates this assembly and an ADB folder beside it. Concrete readers implement Init,
 * FindCard, Read and GetErrMes. Disposing runs Free through Dispose(true), whether it is called
 * directly or from the finalizer, and the IsDispose flag makes later calls return early.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace ImmovablePropertyExhibitionLib
{
    public abstract class ID : IDisposable
    {
        ~ID()
        {
            this.Dispose();
        }
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        public bool IsDispose { get; private set; }

        /// <summary>
        /// IsDispose is set only after Free returns, so if Free throws the flag stays false and a
        /// later Dispose call runs Free again.
        /// </summary>
        protected virtual void Dispose(bool isDisposing)
        {
            if (IsDispose) return;
            if (isDisposing)
            {
                this.Free();
            }
            IsDispose = true;
        }





        /// <summary>
        /// 初始化
        /// </summary>
        /// <returns></returns>
        public abstract bool Init();

        /// <summary>
        /// 停止
        /// </summary>
        /// <returns></returns>
        public abstract bool Free();

        /// <summary>
        /// 是否找到身份证
        /// </summary>
        /// <returns></returns>
        public abstract bool FindCard();


        /// <summary>
        /// 读取身份证信息
        /// </summary>
        /// <param name="Finger">是否读取指纹</param>
        /// <returns></returns>
        public abstract Info Read(bool Finger = false);


        /// <summary>
        /// 取得错误消息
        /// </summary>
        /// <param name="ret">返回结果码</param>
        /// <returns></returns>
        public abstract string GetErrMes(int ret);


        /// <summary>
        /// Plain field record filled by a reader's Read; photo holds the Base64 form of Bitmap and
        /// is kept in step by the Bitmap setter.
        /// </summary>
        public class Info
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
            private Bitmap bitmap;
            public Bitmap Bitmap
            {
                get { return bitmap; }
                set
                {
                    // The image is stored first and photo is refreshed second; if the conversion
                    // throws, the error is swallowed and photo keeps its earlier value while
                    // Bitmap already holds the new image.
                    this.bitmap = value;
                    try
                    {
                        this.photo = Tools.ToBase64(bitmap);
                    }
                    catch { }
                }
            }

            public bool HasFingerData()
            {
                // A missing or empty array counts as no finger data, and so does data whose first
                // two bytes are both zero.
                return FingerData != null && FingerData.Length != 0 && (FingerData[0] != 0 || (FingerData.Length > 1 && FingerData[1] != 0));
            }
            public byte[] FingerData;
        }

    }
    public class LibInfo
    {
        /// <summary>
        /// 我自己
        /// </summary>
        public static System.IO.FileInfo FileInfo
        {
            get
            {
                // A new FileInfo for the assembly that holds this code is built on each access.
                return new System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location);
            }
        }


        /// <summary>
        /// PC通过USB调试线连接手机文件交互工具
        /// </summary>
        public static System.IO.FileInfo AdbFileInfo
        {
            get
            {
                // The path is the assembly folder, a separator, ADB and a trailing separator, so
                // <dir>/ADB/ gives a DirectoryName of <dir>/ADB, the folder itself, which is how
                // Test uses it.
                var lib = LibInfo.FileInfo.DirectoryName ;
                return new System.IO.FileInfo(string.Format("{0}{1}ADB{2}", lib, System.IO.Path.DirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar));
            }
        }
    }
}
