using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using Newtonsoft.Json.Linq;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.infrastructure;
using VelsaTo.Setting;
using Xunit;

// 004's windows, CmdDispatch and MainWindowNode hold WPF types and can't load under Mono (no PresentationFramework):
// these tests go through the program's parts that load without it: the native-messaging exchange and AppInfo.
public class ProgramTests
{
    [DllImport("libc", SetLastError = true)] static extern int pipe(int[] fds);
    [DllImport("libc")] static extern int dup(int fd);
    [DllImport("libc")] static extern int dup2(int from, int to);
    [DllImport("libc")] static extern int close(int fd);
    [DllImport("libc")] static extern IntPtr write(int fd, byte[] buf, IntPtr count);
    [DllImport("libc")] static extern IntPtr read(int fd, byte[] buf, IntPtr count);

    // Runs the action with the process's own descriptor fd (0 stdin, 1 stdout) on a pipe, as the browser connects it.
    static void OnPipe(int fd, Action<int> action)
    {
        var fds = new int[2];
        Assert.Equal(0, pipe(fds));
        int saved = dup(fd);
        dup2(fd == 0 ? fds[0] : fds[1], fd);
        close(fd == 0 ? fds[0] : fds[1]);
        try { action(fd == 0 ? fds[1] : fds[0]); }
        finally { dup2(saved, fd); close(saved); close(fds[fd == 0 ? 1 : 0]); }
    }

    [Fact]
    public void GoogleExchange_ReadsTheLengthPrefixedMessageAndAnswersInTheSameFraming()
    {
        string message = "{\"text\":\"" + new string('签', 2000) + "\"}"; // over 4096 bytes: read in chunks
        string received = null;
        OnPipe(0, browser =>
        {
            byte[] body = Encoding.UTF8.GetBytes(message);
            var frame = new byte[4 + body.Length];
            BitConverter.GetBytes(body.Length).CopyTo(frame, 0);
            body.CopyTo(frame, 4);
            var writer = new Thread(() => { write(browser, frame, (IntPtr)frame.Length); close(browser); });
            writer.Start();
            received = GoogleExchange.OpenStandardStreamIn();
            writer.Join();
        });
        Assert.Equal(message, received);

        var answer = new MemoryStream();
        OnPipe(1, browser =>
        {
            GoogleExchange.OpenStandardStreamOut("后台程序返回消息");
            var buf = new byte[4096];
            int n = (int)read(browser, buf, (IntPtr)buf.Length);
            answer.Write(buf, 0, n);
        });
        byte[] bytes = answer.ToArray();
        Assert.Equal(bytes.Length - 4, BitConverter.ToInt32(bytes, 0));
        Assert.Equal("{\"text\":\"后台程序返回消息\"}", Encoding.UTF8.GetString(bytes, 4, bytes.Length - 4));
    }

    [Fact]
    public void AppInfo_ReadsAndSavesAppJson_MissingFieldsTakeDefaults()
    {
        string path = AppDomain.CurrentDomain.BaseDirectory + "/App.json";
        string shipped = File.ReadAllText(path);
        try
        {
            var info = AppInfo.GetInstance();
            Assert.Equal(JObject.Parse(shipped)["version"].ToString(), info.version);
            info.service = "http://127.0.0.1:81";
            info.beta = true;
            Assert.True(info.Save());
            var again = AppInfo.GetInstance();
            Assert.Equal("http://127.0.0.1:81", again.service);
            Assert.True(again.beta);

            File.WriteAllText(path, "{\"version\":\"2.1\"}");
            Assert.Equal("0", AppInfo.GetInstance().inner_version);
            File.WriteAllText(path, "not json");
            Assert.Equal("", AppInfo.GetInstance().version);
        }
        finally { File.WriteAllText(path, shipped); }
    }

    [Fact]
    public void HasDeviceConfig_OnceTheSettingsWindowSavedTheDevices()
    {
        string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config", "DeviceConfig.config");
        File.Delete(file);
        var info = AppInfo.GetInstance();
        Assert.False(info.HasDeviceConfig());
        // SettingViewModel.DoSave writes the devices this way.
        SettingsService.Instance.SaveSettings(new DeviceConfig());
        try { Assert.True(info.HasDeviceConfig()); }
        finally { File.Delete(file); }
    }

    [Fact]
    public void HasUpdate_AsksTheUpdateServerForAPatch_NoneOnlyForState0OrNoServer()
    {
        JObject request = null;
        int state = 1;
        var server = new Loopback((c, body) =>
        {
            request = JObject.Parse(body);
            c.Response.ContentType = "application/json";
            return "{\"State\":" + state + ",\"Message\":\"\",\"Result\":\"\"}";
        });
        using (server)
        {
            var info = AppInfo.GetInstance();
            info.version = "1.2";
            info.inner_version = "5";
            info.service = server.Url;
            info.update = "/api/update?beta=False";
            Assert.True(info.HasUpdate());
            Assert.Equal("1.2", (string)request["version"]);
            Assert.Equal("5", (string)request["innerVersion"]);
            Assert.Equal("checkPatch", (string)request["cmd"]);
            state = 0;
            Assert.False(info.HasUpdate());
        }
        // The server is gone: a network error counts as no update.
        var gone = AppInfo.GetInstance();
        gone.service = server.Url;
        gone.update = "/api/update";
        Assert.False(gone.HasUpdate());
    }
}
