/*
 * Wraps managed delegates in COM-visible objects so that code working through COM can call back
 * into .NET. Each dispatch class stores one delegate at construction and passes its Callback
 * arguments to it unchanged. The two classes differ only in that the compare variant carries an
 * extra screenPathName string. The interfaces give each callback shape a fixed identity and put
 * Callback at dispatch ID 0.
 */
using System;

namespace VelsaTo.Common.SDK.HEBEICA
{
    public class HeBeiCASDK
    {
        public delegate void ReadIDCardCallBack(int ret, string backData, string img);
        public delegate void ReadIDCardAndCompareCallBack(int ret, string backData, string img, string screenPathName);
        [System.Runtime.InteropServices.ComVisible(true),
        System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
        public class ReadIDCardDispatch : HeBeiCASDK.IReadIDCardDispatch
        {
            /// <summary>
            /// Set once by the constructor. If it is null, Callback returns without doing anything
            /// because of the null-conditional invoke.
            /// </summary>
            private HeBeiCASDK.ReadIDCardCallBack ReadIDCardCallBack;
            public ReadIDCardDispatch(HeBeiCASDK.ReadIDCardCallBack ReadIDCardCallBack)
            {
                this.ReadIDCardCallBack = ReadIDCardCallBack;
            }
            /// <summary>
            /// Dispatch ID 0 is the default member, so a late-bound caller that invokes the object
            /// itself reaches this method.
            /// </summary>
            [System.Runtime.InteropServices.DispId(0)]
            public void Callback(int ret, string backData, string img)
            {
                this.ReadIDCardCallBack?.Invoke(ret, backData, img);
            }
        }
        [System.Runtime.InteropServices.ComVisible(true),
        System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
        public class ReadIDCardAndCompareDispatch : HeBeiCASDK.IReadIDCardAndCompareDispatch
        {
            private HeBeiCASDK.ReadIDCardAndCompareCallBack ReadIDCardAndCompareCallBack;
            public ReadIDCardAndCompareDispatch(HeBeiCASDK.ReadIDCardAndCompareCallBack ReadIDCardAndCompareCallBack)
            {
                this.ReadIDCardAndCompareCallBack = ReadIDCardAndCompareCallBack;
            }
            [System.Runtime.InteropServices.DispId(0)]
            public void Callback(int ret, string backData, string img, string screenPathName)
            {
                this.ReadIDCardAndCompareCallBack?.Invoke(ret, backData, img, screenPathName);
            }
        }
        /// <summary>
        /// The fixed Guid keeps the interface ID stable across builds. The dual type lets callers
        /// bind either through the vtable or through IDispatch.
        /// </summary>
        [System.Runtime.InteropServices.ComVisible(true)]
        [System.Runtime.InteropServices.Guid("79EDDA1C-F243-47C5-8954-5DEF01FA3DEE")]
        [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
        public interface IReadIDCardDispatch
        {
            /// <summary>
            /// PreserveSig exports the signature as declared, without rewriting it into an
            /// HRESULT-returning form.
            /// </summary>
            [System.Runtime.InteropServices.DispId(0), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
            void Callback(int ret, string backData, string img);
        }
        [System.Runtime.InteropServices.ComVisible(true)]
        [System.Runtime.InteropServices.Guid("CE098B08-2A38-420A-BA8A-B92ECFDBA0B1")]
        [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
        public interface IReadIDCardAndCompareDispatch
        {
            [System.Runtime.InteropServices.DispId(0), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
            void Callback(int ret, string backData, string img, string screenPathName);
        }
    }
}
