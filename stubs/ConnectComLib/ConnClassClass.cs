// Stand-in for ConnectComLib.ConnClassClass, the Hebei CA M30A ID-card reader COM server.
// No reader is attached: each read calls the caller's callback (DispId 0, "Callback") at once with ret = -1.
using System.Reflection;

namespace ConnectComLib
{
    public class ConnClassClass
    {
        private const int ERR_NO_DEVICE = -1;

        /// <summary>读身份证并人证比对：回调 Callback(ret, backData, img, screenPathName)</summary>
        public void ComManAndIDCard(object callback) => Answer(callback, ERR_NO_DEVICE, "", "", "");

        /// <summary>读身份证：回调 Callback(ret, backData, img)</summary>
        public void ReadIDCard(object callback) => Answer(callback, ERR_NO_DEVICE, "", "");

        private static void Answer(object callback, params object[] args)
        {
            MethodInfo method = callback?.GetType().GetMethod("Callback");
            method?.Invoke(callback, args);
        }
    }
}
