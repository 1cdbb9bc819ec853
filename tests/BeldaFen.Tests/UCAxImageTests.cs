/*
 * Drives the image editor control the way a hosting form would. The constructor writes a 200 by
 * 100 white PNG with a red 20 by 20 square at its top left to a temp file, and shows the control
 * filling a form. Each test opens that file with OpenPic, presses toolbar buttons reached through
 * private fields by name, and checks the saved file or the picture control's size. Clicks on the
 * picture go through the protected OnMouseClick of the private m_aximg control. Dispose closes the
 * form and deletes the file.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using BeldaFen;
using Xunit;

// UCAxImage as 028 hosts it: a form holds the editor, OpenPic loads a file, the toolbar edits and saves it.
public class UCAxImageTests : IDisposable
{
    readonly Form m_form = new Form { Width = 900, Height = 700 };
    readonly UCAxImage m_view = new UCAxImage { Dock = DockStyle.Fill };
    /// <summary>
    /// xUnit builds a new instance for each test, so the random name gives every test its own file
    /// and none sees another's saved edits.
    /// </summary>
    readonly string m_file = Path.Combine(Path.GetTempPath(), "belda_" + Guid.NewGuid().ToString("N") + ".png");

    public UCAxImageTests()
    {
        using (var bmp = new Bitmap(200, 100))
        {
            using (var g = Graphics.FromImage(bmp)) { g.Clear(Color.White); g.FillRectangle(Brushes.Red, 0, 0, 20, 20); }
            bmp.Save(m_file, ImageFormat.Png);
        }
        m_form.Controls.Add(m_view);
        m_form.Show();
        // Handles the messages that Show queued, so the form and the docked control are laid out
        // before a test clicks anything.
        Application.DoEvents();
    }

    public void Dispose() { m_form.Dispose(); File.Delete(m_file); }

    /// <summary>
    /// Reads a private instance field by its name. A misspelt name makes GetField return null, and
    /// the call then throws NullReferenceException.
    /// </summary>
    T Field<T>(object o, string name) => (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(o);
    void Click(string button) => Field<ToolStripButton>(m_view, button).PerformClick();

    // A click on the picture control, which passes it on to the panel the editor listens on.
    void ClickPicture(int x, int y) => typeof(Control).GetMethod("OnMouseClick", BindingFlags.Instance | BindingFlags.NonPublic)
        .Invoke(Field<Control>(m_view, "m_aximg"), new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, y, 0) });

    /// <summary>
    /// The bytes are read first so the image holds no handle on the file, which later saves and the
    /// delete in Dispose need.
    /// </summary>
    static Size SizeOf(string file) { using (var img = Image.FromStream(new MemoryStream(File.ReadAllBytes(file)))) return img.Size; }

    [Fact]
    public void RotateThenSave_OverwritesOriginalAndReportsIt()
    {
        string saved = null;
        m_view.AfterImageSaved = f => { saved = f; return true; };
        Assert.True(m_view.OpenPic(m_file));

        Click("toolBtnRotateR");
        Click("toolBtnSave");

        Assert.Equal(m_file, saved);
        Assert.Equal(new Size(100, 200), SizeOf(m_file));
        using (var bmp = new Bitmap(new MemoryStream(File.ReadAllBytes(m_file))))
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(90, 5).ToArgb()); // the red top-left corner is now top-right
    }

    [Fact]
    public void CropByTwoClicksOnPicture_KeepsTheDrawnRectangle()
    {
        Assert.True(m_view.OpenPic(m_file));
        Click("toolBtnClip");
        // The two clicks are opposite corners: 70 − 10 = 60 wide and 50 − 10 = 40 high, which is
        // the size the saved file must have.
        ClickPicture(10, 10);
        ClickPicture(70, 50);
        Click("toolBtnSave");

        Assert.Equal(new Size(60, 40), SizeOf(m_file));
    }

    [Fact]
    public void Crop_SizesThePictureToTheCroppedPart()
    {
        Assert.True(m_view.OpenPic(m_file));
        Click("toolBtnClip");
        ClickPicture(10, 10);
        ClickPicture(70, 50);

        // Without any save, the picture control itself must take the 60 by 40 size of the cropped
        // part.
        Assert.Equal(new Size(60, 40), Field<Control>(m_view, "m_aximg").Size);
    }

    [Fact]
    public void RotateThenOriginalSize_KeepsTheTurnedShape()
    {
        Assert.True(m_view.OpenPic(m_file));
        Click("toolBtnRotateR");
        // Original size after a right turn must follow the turned 100 by 200 picture, not the 200
        // by 100 one that was loaded.
        Click("toolBtnZoomOri");

        Assert.Equal(new Size(100, 200), Field<Control>(m_view, "m_aximg").Size);
    }

    [Fact]
    public void DeskewByVerticalLine_TurnsAQuarter()
    {
        Assert.True(m_view.OpenPic(m_file));
        Click("toolBtnRotate");
        // Both clicks share x = 50, so the drawn line runs straight down and is 50 pixels long;
        // the test expects this to turn the picture a quarter.
        ClickPicture(50, 10);
        ClickPicture(50, 60);
        Click("toolBtnSave");

        // A quarter turn to the left moves the red square from the top left to x 0 to 19, y 180 to
        // 199 of the 100 by 200 result.
        Assert.Equal(new Size(100, 200), SizeOf(m_file));
        using (var bmp = new Bitmap(new MemoryStream(File.ReadAllBytes(m_file))))
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(5, 190).ToArgb()); // a line drawn downwards turns the picture to the left
    }

    [Fact]
    public void OpenPic_MissingFile_FailsWithLastError()
    {
        Assert.False(m_view.OpenPic(m_file + ".none"));
        // A file that does not exist gives false, with the reason kept in LastError; the test
        // matches only a part of its message.
        Assert.Contains("指定图片路径参数有误", m_view.LastError.Message);
    }
}
