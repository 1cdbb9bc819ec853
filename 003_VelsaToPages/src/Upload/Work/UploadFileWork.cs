/*
 * Upload task: PreWork reads DJBH and opid from the query collection, and UIForm builds the
 * Upload_DJSJ_File control around a YwWork_UploadFile. PreWork must run before UIForm, because
 * UIForm copies DJBH and Host into that service object.
 */
using VelsaTo.Pages.WorkBase;
using System.Windows.Controls;
using VelsaTo.Pages.Upload.Page;

 

namespace VelsaTo.Pages.Upload.Work
{
    public class UploadFileWork : UploadWorkBase
    {
        public string DJBH { get; set; }

        /// <summary>
        /// 操作id 从界面传来的唯一标示一个操作
        /// </summary>
        public string Operation_id { get; set; }

        public override bool PreWork()
        {
            // Refuses to start a second task while one is still running.
            if (isRunning)
            {
                m_strErrorMsg = "已经在执行扫描了，一次只能开展一个扫描工作";
                return false;
            }

            DJBH = m_QueryColl["DJBH"];
            Operation_id = m_QueryColl["opid"];

            return true;
        }

        public override ContentControl UIForm()
        {
            return new Upload_DJSJ_File()
            {
                YW = new YwWork_UploadFile(m_QueryColl) { DJBH = DJBH, m_strHost = Host }
            };
        }



        public override  bool DoClear()
        {
            base.DoClear();

 

            return true;
        }

 
    }

    
}
