/*
 * Chooses and builds the WPF page for a project scan from the query string, then exposes it as
 * this work's UI. PreWork calls GetPageControl, which first checks the project value for XT and
 * XTXX, then branches on ScanType and the project; each GetView_ helper then picks a control by
 * the type value. The result is kept in m_view, and UIForm hands it out. A null from any helper
 * makes PreWork fail with an error message, so UIForm should be used only after PreWork returns
 * true. DoClear runs the Dispose callback before the base cleanup.
 */
using System;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using SouthCameraScan;


namespace VelsaTo.Pages.Scan.Work
{
    public class ScanWork_Project : WorkBase.ProjectWorkBase
    {
        /// <summary>
        /// Callback shape for Dispose; DoClear ignores its bool result.
        /// </summary>
        public delegate bool Event();

        public override bool PreWork()
        {
            // Refuses a second open while this work is running; the message is left in
            // m_strErrorMsg for the caller.
            if (isRunning)
            {
                m_strErrorMsg = "当前类型页面已经打开！";
                return false;
            }
            // A null here means no helper matched the project/type pair, for example project XX
            // with type MQ.
            m_view = GetPageControl();
            if (m_view == null)
            {
                m_strErrorMsg = "没有找到项目[" + QueryString["project"] + "]类型[" + QueryString["type"] + "]对应的页面";
                return false;
            }
            return true;
        }

        private System.Windows.Controls.UserControl m_view = null;

        private System.Windows.Controls.UserControl GetPageControl()
        {
            //先判断控制器
            switch (this.QueryString["project"]?.ToUpper())
            {
                // XT and XTXX are checked before ScanType, so they win for every scan type; the ?.
                // and ToUpper let a missing project fall through to the next switch and make the
                // match case-insensitive.
                case "XT":
                    return GetView_XT();
                case "XTXX":
                    return GetView_XTXX();
                default:
                    break;
            }

            //然后判断窗口类型
            switch (this.ScanType)
            {
                // Under TALNOTIX, any project other than ST, including a missing one, gets the
                // TALNOTIX page.
                case Common.Models.ScanType.TALNOTIX:
                    switch (this.QueryString["project"]?.ToUpper())
                    {
                        case "TALNOTIX":
                            return GetView_TALNOTIX();
                        case "ST":
                            return GetView_ST();
                        default:
                            return GetView_TALNOTIX();
                    }
                case Common.Models.ScanType.XX:
                    // Here the project is compared without ToUpper, but both branches return the
                    // XX page, so every project value ends the same way.
                    switch (this.QueryString["project"])
                    {
                        case "XX":
                            return GetView_XX();
                        default:
                            return GetView_XX();
                    }
                default:
                    // 设备类型不是 TALNOTIX/XX 时按项目选页面
                    switch (this.QueryString["project"]?.ToUpper())
                    {
                        // For other scan types, project "st" upper-cases to ST and gets the ST
                        // page, and anything that is not XX falls back to TALNOTIX.
                        case "ST":
                            return GetView_ST();
                        case "XX":
                            return GetView_XX();
                        default:
                            return GetView_TALNOTIX();
                    }
            }
        }

        private System.Windows.Controls.UserControl GetView_TALNOTIX()
        {
            // Only XXCJ builds a page; MQ, a missing type and any other value return null, which
            // PreWork reports as no page found.
            switch (this.QueryString["type"]?.ToUpper())
            {
                case "XXCJ":
                    // The page gets this work plus a business object carrying the same Host and
                    // the djbh from the query.
                    return new VelsaTo.Pages.Scan.Comm.CommScan_Project_TALNOTIX_XXCJ() { work = this, YW= new YwWork_Project_TALNOTIX() { Host=this.Host,Djbh= this.QueryString["djbh"] } };
                case "MQ":
                    break;
                case null:
                    break;
                default:
                    break;
            }

            return null;
        }

        private System.Windows.Controls.UserControl GetView_XX()
        {
            switch (this.QueryString["type"]?.ToUpper())
            {
                case "DZQZ":
                    return new VelsaTo.Pages.Scan.DocCamera.UCJYScan_Project_XX_DZQZ(new YwWork_Project_XX() { Djbh=this.QueryString["djbh"], QueryString=this.QueryString},this);
                case null:
                    break;
                default:
                    break;
            }

            return null;
        }

        private System.Windows.Controls.UserControl GetView_XTXX()
        {
            switch (this.QueryString["type"]?.ToUpper())
            {
                case "MQ":
                    return new VelsaTo.Pages.Project.ZenriTix.MianQian.MianQianUI(this.QueryString["djbh"]);
                case null:
                    break;
                default:
                    break;
            }

            return null;
        }

        private System.Windows.Controls.UserControl GetView_ST()
        {
            // type is matched as given, without ToUpper, so "room" returns null while "ROOM"
            // matches.
            switch (this.QueryString["type"])
            {
                case "ROOM":
                    return new VelsaTo.Pages.Scan.Comm.CommScan_Project_ST_ROOM() 
                    { 
                        work = this, 
                        YW = new YwWork_Project_ST()
                        {
                            Host = this.Host,
                            DJBH = this.QueryString["djbh"],
                            QueryString = this.QueryString
                        }
                    };
                // XKZ builds the same ROOM control as ROOM.
                case "XKZ":
                    return new VelsaTo.Pages.Scan.Comm.CommScan_Project_ST_ROOM()
                    {
                        work = this,
                        YW = new YwWork_Project_ST()
                        {
                            Host = this.Host,
                            DJBH = this.QueryString["djbh"],
                            QueryString = this.QueryString
                        }
                    };
                case null:
                    break;
                default:
                    break;
            }

            return null;
        }

        private System.Windows.Controls.UserControl GetView_XT()
        {
            switch (this.QueryString["type"]?.ToUpper())
            {
                case "MC":
                    return new VelsaTo.Pages.Project.ObveBex.MianQian.MianQianUI(this.QueryString["djbh"]);
                case null:
                    break;
                default:
                    break;
            }

            return null;
        }

        public override bool DoClear()
        {
            // The callback is set by whoever owns the page and runs before the base cleanup; when
            // none is set, nothing is called.
            Dispose?.Invoke();
            base.DoClear();
            return true;
        }

        public override System.Windows.Controls.ContentControl UIForm()
        {
            // Null until PreWork has run successfully.
            return m_view;
        }


        public Event Dispose { get; set; }


    }
}
