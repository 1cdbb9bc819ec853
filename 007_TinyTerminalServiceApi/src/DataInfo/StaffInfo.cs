/*
 * Plain record of a staff member's name, number and default head.
 */
namespace TinyTerminalServiceApi.DataInfo
{
    public class StaffInfo
    {
        public string DefaultHead;
        public string Name;
        public string PNumber;
    }
}
