/*
 * Holds one material row, with a serial number, a name, two state strings and a form id, as plain
 * settable properties with no logic.
 */
namespace VelsaTo.Pages.Project.GalneBex.MianQian.Models
{
    public class MaterialInfoModel
    {
        public int SerialNumber { get; set; }
        public string MaterialName { get; set; }
        public string ResultState { get; set; }
        public string CAState { get; set; }
        public string Formid { get; set; }
    }
}
