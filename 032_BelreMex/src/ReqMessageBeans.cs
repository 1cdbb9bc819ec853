namespace BelreMex
{
    // Beans that ReqMessage holds as fields. No job fills them, so they carry no members.
    public class AnyWriteChallengeCodeReqMessage { }
    public class BusinessInfo { }
    public class ExternalAnyWriteInfo { }
}
