/*
 * Close request whose Validate performs no checks, not even the DocNo check of MQRequest.
 */
namespace MQSdk
{
    public class MQCloseRequest : MQRequest
    {
        public override void Validate()
        {
        }
    }
}
