/*
 * Says whether a response result comes back as a string or bytes.
 */
namespace TinyTerminalServiceApi
{
    public enum ResultType
    {
        String,
        Byte
    }
}
