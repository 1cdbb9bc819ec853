/*
 * Wraps an HSServicesImpl and forwards every IIDCardService member to it. Before each read, it
 * handshakes with ADBListener and, if connected, speaks a prompt to place the card in the reading
 * area.
 */
using ImmovablePropertyExhibitionLib;
using DalteTia;
using static DalteTia.LogModule;

namespace VelsaTo.Common.IDCard
{
    public class WELSANEXServicesImpl : IIDCardService
    {
        /// <summary>
        /// Created in the constructor and never replaced, so LastError and the device state are the
        /// inner reader's.
        /// </summary>
        HSServicesImpl hSServicesImpl;
        public WELSANEXServicesImpl()
        {
            hSServicesImpl = new HSServicesImpl();
        }
        public YWMessage LastError => ((IIDCardService)hSServicesImpl).LastError;

        public bool CloseDevice()
        {
            return ((IIDCardService)hSServicesImpl).CloseDevice();
        }

        public bool OpenDevice()
        {
            return ((IIDCardService)hSServicesImpl).OpenDevice();
        }

        bool IIDCardService.ReadIDCardInfo(ref IDCardInfo info)
        {
            Say();
            return ((IIDCardService)hSServicesImpl).ReadIDCardInfo(ref info);
        }

        bool IIDCardService.ReadIDCardInfoExt(ref IDCardInfo info)
        {
            Say();
            return ((IIDCardService)hSServicesImpl).ReadIDCardInfoExt(ref info);
        }

        void Say()
        {
            // Handshake comes first so IsConnect reflects the current link; when it is not
            // connected no prompt is spoken and the read still goes ahead.
            ADBListener.Instance.Handshake();
            if (!ADBListener.Instance.IsConnect)
            {
            }
            else
                ADBListener.Instance.Say("请将身份证放至阅读区");
        }
    }
}
