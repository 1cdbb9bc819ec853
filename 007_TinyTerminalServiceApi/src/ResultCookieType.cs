/*
 * Says whether cookies come back as a string or a CookieCollection.
 */
namespace TinyTerminalServiceApi
{
    public enum ResultCookieType
    {
        String,
        CookieCollection
    }
}
