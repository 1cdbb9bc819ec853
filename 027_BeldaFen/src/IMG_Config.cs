namespace BeldaFen
{
    /// <summary>
    /// Settings of the picture editor: width of the side bar and the step of one brightness or contrast click (percent).
    /// </summary>
    public class IMG_Config
    {
        public static readonly IMG_Config instance = new IMG_Config();

        public int SideBarWidth = 150;
        public int LightStep = 10;
        public int ContrastStep = 10;
    }
}
