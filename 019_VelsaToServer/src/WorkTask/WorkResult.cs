/*
 * Holds the success flag, error text and payload of a JSON command answer.
 */
namespace VelsaTo.Server.WorkTask
{
    public class WorkResult
    {
        public int success { get; set; }
        public string lasterror { get; set; }
        public object message { get; set; }
    }
}
