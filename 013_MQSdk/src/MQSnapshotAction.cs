/*
 * Snapshot action that posts to /mq/action/snapshot; with no message targets, only the immediate
 * reply reports its outcome.
 */
using MQDomain;

namespace MQSdk
{
    public class MQSnapshotAction : MQBaseAction<MQSnapshotRequest, MQSnapshotResponse>
    {
        public MQSnapshotAction(string root)
        {
            apiRoot = root;
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/snapshot";
        }
    }
}
