/*
 * A WPF window that, once loaded, shows each signature bitmap of paramPic beside a drop-down of
 * the entries of paramZJXX. After it closes, GetResult writes each row's chosen entry into that
 * row's xm and zjhm. Both lists must be set before the window loads, and choices matches each
 * drop-down to its picture by index.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace VelsaTo.Server.Project
{
    /// <summary>
    /// Asks whose each signature picture is (xx_dzqm_spb with several signers): a row a picture, each with the names of
    /// paramZJXX ({xm, zjhm}) to choose from, preset in order.
    /// </summary>
    public class Form_XX_SignNameToXM : Window
    {
        public List<Dictionary<string, object>> paramPic { get; set; }
        public List<string[]> paramZJXX { get; set; }
        private readonly List<ComboBox> choices = new List<ComboBox>();

        public Form_XX_SignNameToXM()
        {
            Title = "请选择签名对应的人员";
            SizeToContent = SizeToContent.WidthAndHeight;
            WindowStartupLocation = WindowStartupLocation.CenterScreen;
            // The rows are built on Loaded rather than in the constructor, because the constructor
            // runs before setters can give paramPic and paramZJXX their values.
            Loaded += (s, e) => Build();
        }

        private void Build()
        {
            var panel = new StackPanel { Margin = new Thickness(10) };
            for (int i = 0; i < paramPic.Count; i++)
            {
                var ms = new MemoryStream();
                ((System.Drawing.Bitmap)paramPic[i]["signPic"]).Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                var picture = new BitmapImage();
                picture.BeginInit();
                picture.StreamSource = ms;
                picture.EndInit();
                // Each entry shows its first and second strings joined by two spaces ({"A","B"}
                // shows "A  B"), and row i starts on entry i.
                var combo = new ComboBox { ItemsSource = paramZJXX.Select(z => z[0] + "  " + z[1]).ToList(), SelectedIndex = i, Width = 240, Margin = new Thickness(10, 0, 0, 0), VerticalAlignment = VerticalAlignment.Center };
                choices.Add(combo);
                var row = new StackPanel { Orientation = Orientation.Horizontal, Margin = new Thickness(0, 4, 0, 4) };
                row.Children.Add(new Image { Source = picture, Height = 80 });
                row.Children.Add(combo);
                panel.Children.Add(row);
            }
            var ok = new Button { Content = "确定", Width = 80, Margin = new Thickness(0, 10, 0, 0) };
            // OK only closes the window. GetResult reads the choices afterwards and still finds
            // the closed window's ComboBoxes.
            ok.Click += (s, e) => Close();
            panel.Children.Add(ok);
            Content = panel;
        }

        /// <summary>
        /// paramPic with each picture's chosen xm and zjhm (the row's own order where nothing was chosen).
        /// </summary>
        public List<Dictionary<string, object>> GetResult()
        {
            for (int i = 0; i < paramPic.Count; i++)
            {
                // Takes the chosen index, or the row's own index when the drop-downs were never
                // built or nothing is selected. For example, row 2 with no selection takes
                // paramZJXX[2], so there must be at least as many entries as pictures.
                int k = i < choices.Count && choices[i].SelectedIndex >= 0 ? choices[i].SelectedIndex : i;
                paramPic[i]["xm"] = paramZJXX[k][0];
                paramPic[i]["zjhm"] = paramZJXX[k][1];
            }
            // The same list comes back, changed in place, so the caller's paramPic holds xm and
            // zjhm too.
            return paramPic;
        }
    }
}
