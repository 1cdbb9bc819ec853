/*
 * Carries a tab's title, counter key and content control from the dispatcher to the main window's
 * tab opener.
 */
using System.Windows.Controls;

namespace VelsaTo.infrastructure
{
    public class OpenWinArgs
    {
        public OpenWinArgs()
        {
            
        }
        public string Title { get; set; }
        public int Counter { get; set; }
        public ContentControl UI { get; set; }
    }
}
