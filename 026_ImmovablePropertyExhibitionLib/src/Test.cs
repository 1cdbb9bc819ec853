/*
 * Resets the adb forward of local port 8880 to device port 9999, running adb.exe from the ADB
 * folder.
 */
namespace ImmovablePropertyExhibitionLib
{
    public class Test
    {
        public static void test()
        {
            // 移除转发
            Tools.RunExe(new string[]{
                 $"adb.exe forward --remove tcp:8880",
                 $"adb.exe forward tcp:8880 tcp:9999"
            }, LibInfo.AdbFileInfo.DirectoryName, 1);
        }
    }
}
