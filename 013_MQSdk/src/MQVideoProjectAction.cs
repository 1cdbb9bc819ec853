/*
 * Video projection action that posts to /mq/action/videoproject. It registers no message targets,
 * so the websocket client passes it no messages.
 */
using System;
using MQSdk.Internal;
using MQDomain;

namespace MQSdk
{
    public class MQVideoProjectAction : MQBaseAction<MQVideoProjectRequest, MQVideoProjectResponse>
    {
        public MQVideoProjectAction(string root)
        {
            apiRoot = root;
        }

        public event EventHandler<MQVideoProjectResponse> OnFrame;

        public event EventHandler<MQVideoProjectResponse> OnCapture;

        internal override string GetApiUrl()
        {
            return "/mq/action/videoproject";
        }

        public void Stop()
        { 
        }
        public MQResponse Capture()
        {
            return null;
        }
    }
}
