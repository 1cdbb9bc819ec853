/*
 * Card holder data that YSTSTSCardReaderImp fills from the MQ device response. Birth is not stored
 * but recomputed from sfzh on each read.
 */
namespace VelsaTo.Common.Models
{
    public class SFZXX
    {
        public string mc { get; set; }
        public string sfzh { get; set; }
        public string xb { get; set; }
        public string dz { get; set; }
        public string fzjg { get; set; }
        public string qsrq { get; set; }
        public string zzrq { get; set; }
        /// <summary>
        /// An 18-character number takes year, month and day from positions 6, 10 and 12, so
        /// "XXXXXX19900102XXXX" gives "1990- 01- 02". A 15-character one takes a two-digit year
        /// from position 6. Parts are joined with "- " and not checked for digits; other lengths
        /// give " " and null or empty gives "".
        /// </summary>
        private string GetBirth(string IDCard)
        {
            if (string.IsNullOrEmpty(IDCard))
            {
                return "";
            }
            else
            {
                string rts = " ";
                if (IDCard.Length == 15)
                {
                    string birthYear_two = IDCard.Substring(6, 2);
                    string birthDay_month = IDCard.Substring(8, 2);
                    string birthDay_day = IDCard.Substring(10, 2);
                    rts = birthYear_two + "- " + birthDay_month + "- " + birthDay_day;
                }
                if (IDCard.Length == 18)
                {
                    string birthYear_four = IDCard.Substring(6, 4);
                    string birthDay_month = IDCard.Substring(10, 2);
                    string birthDay_day = IDCard.Substring(12, 2);
                    rts = birthYear_four + "- " + birthDay_month + "- " + birthDay_day;
                }
                return rts;
            }
        }
        public string birth
        {
            get { return GetBirth(sfzh); }
        }
        public string mz { get; set; }
        public string photopath { get; set; }
        public string photo_compare { get; set; }
        public string Photo_ComparePath { get; set; }
        public string photo_passFlag { get; set; }
    }
}
