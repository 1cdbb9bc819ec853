using Newtonsoft.Json;

namespace BelreMex
{
    /// <summary>
    /// The serializer tcpTransport falls back on when the first attempt throws: it skips
    /// reference loops and null members instead of failing on them.
    /// </summary>
    public class JsonMapper
    {
        public static string ObjectToJson(object value)
        {
            return JsonConvert.SerializeObject(value, new JsonSerializerSettings { ReferenceLoopHandling = ReferenceLoopHandling.Ignore, NullValueHandling = NullValueHandling.Ignore });
        }
    }
}
