/*
 * Operator details. CurrentUserInfo.Token fills one from FunHelper.DeserialiseUser and keeps it
 * only if its TimeStamp parses to a newer time than the current one.
 */
namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 操作人的详细信息
    /// </summary>
    public class ApplicationUser
    {
        public int Id { get; set; }
        public string UserName { get; set; }
        public string UserReallyName { get; set; }
        public int SystemId { get; set; }
        public string CompanyId { get; set; }
        public string CompanyName { get; set; }
        public int CompanyType { get; set; }
        public bool IsAuthenticated { get; set; }
        public string SystemName { get; set; }
        public string TimeStamp { get; set; }
    }
}
