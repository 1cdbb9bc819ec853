// Stand-in for Microsoft.WindowsAPICodePack.Dialogs.CommonOpenFileDialog as its callers use it: a folder picker (both set IsFolderPicker and ignore the result) on the WinForms dialog; FileName stays empty when cancelled.
using System.Windows.Forms;

namespace Microsoft.WindowsAPICodePack.Dialogs
{
    public class CommonOpenFileDialog
    {
        public bool IsFolderPicker { get; set; }

        public string FileName { get; private set; } = string.Empty;

        public void ShowDialog()
        {
            using (var dialog = new FolderBrowserDialog())
                FileName = dialog.ShowDialog() == DialogResult.OK ? dialog.SelectedPath : string.Empty;
        }
    }
}
