using Newtonsoft.Json;

namespace MQSdk.Internal
{
    /// <summary>
    /// JSON conversions used for the terminal's requests, replies and push messages.
    /// </summary>
    internal static class JsonExtensions
    {
        public static T ToObject<T>(this string json)
        {
            return JsonConvert.DeserializeObject<T>(json);
        }

        public static string ToJson(this object obj)
        {
            return JsonConvert.SerializeObject(obj);
        }
    }
}
