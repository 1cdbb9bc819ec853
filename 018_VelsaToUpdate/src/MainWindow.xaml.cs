/*
 * Runs the updater window. A button starts GetPatch on a background task, which asks the service
 * for the pending patches and then downloads each one in order. Each archive arrives as Base64
 * text, is written under update/patch, unzipped into update/temp and copied over the application
 * folder, and the new version is then recorded in App.json. A second handler installs zip archives
 * already in update/patch without contacting the service. Progress lines go through AddMsg, which
 * hands them to the UI thread, and closing the window offers to start dormezo.exe.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
namespace VelsaTo.Update {
    /// <summary>
    /// MainWindow.xaml 的交互逻辑
    /// </summary>
    public partial class MainWindow : Window {
        public MainWindow() {
            InitializeComponent();
            app = AppInfo.GetInstance();
            // Appends version and inner version joined by a dot to the label's existing text, e.g.
            // "2.1" and "5" give "2.1.5".
            label_version.Content += app.version + "." + app.inner_version;
            label_service.Content += app.service;
        }
        /// <summary>
        /// Shared with the background task, which reads the server address from it and writes the
        /// new version fields into it.
        /// </summary>
        public AppInfo app = null;
        /// <summary>
        /// Rows from the last getPatchInfo reply; they are installed first to last, and the last
        /// row is reported as the newest.
        /// </summary>
        private DataTable dtVersion;
        public string msg = string.Empty;
        /// <summary>
        /// Set by CopyDirToNewDir when a copy throws, then shown by GetPatch.
        /// </summary>
        public string lastError = string.Empty;
        /// <summary>
        /// Archives found by button2_Click; cleared at the start of each scan.
        /// </summary>
        private List<FileInfo> updateFileInfo = new List<FileInfo>();
        private void Button_Click(object sender, RoutedEventArgs e) {
            // The button stays disabled until the task ends, so it cannot start a second update
            // meanwhile; the continuation re-enables it through the dispatcher.
            btnUpdate.IsEnabled = false;
            listbox_msg.Items.Clear();
            Task.Factory.StartNew(new Action(() => {
                GetPatch();
            })).ContinueWith(t => {
                btnUpdate.Dispatcher.BeginInvoke(new Action(() => {
                    btnUpdate.IsEnabled = true;
                }));
            });
        }

        public void GetPatch() {
            try {
                if(app.service == "") {
                    AddMsg("服务器地址为空，请先登录！");
                    return;
                }
                // The two values are joined with nothing between them, so any separator must
                // already be part of one of them.
                string url = app.service + app.update;
                AddMsg("*****************************************");
                AddMsg("正在获取版本信息......");
                // Sends the installed version and asks for patch info; jsonresult is then parsed
                // into a DataTable.
                var result = HttpHelper.PostToApi(url, new {
                    version = app.version,
                    inner_version = app.inner_version,
                    fun = "getPatchInfo"
                });
                if(result.success == 0) {
                    AddMsg(result.lasterror);
                    return;
                }
                dtVersion = JsonConvert.DeserializeObject<DataTable>(result.jsonresult);
                // With zero rows the index is -1, which throws, and the catch below shows the
                // message.
                AddMsg("最新版本为 v" + dtVersion.Rows[dtVersion.Rows.Count - 1]["VERSION"]);
                for(int i = 0; i < dtVersion.Rows.Count; i++) {
                    AddMsg("*****************************************");
                    // FILE_SIZE is shown after integer division by 1024, e.g. 150000 gives 146KB.
                    AddMsg("正在获取补丁包 v" + dtVersion.Rows[i]["VERSION"] + "，大小：" + int.Parse(dtVersion.Rows[i]["FILE_SIZE"].ToString()) / 1024 + "KB");
                    // Each patch is fetched in its own request by its id and inner_version.
                    result = HttpHelper.PostToApi(url, new {
                        id = dtVersion.Rows[i]["id"].ToString(),
                        inner_version = dtVersion.Rows[i]["inner_version"].ToString(),
                        fun = "getPatch"
                    });
                    if(result.success == 0) {
                        AddMsg(result.lasterror);
                        AddMsg("安装已终止！");
                        // Breaking here skips the remaining patches, but the closing lines after
                        // the loop are still written.
                        break;
                    }
                    AddMsg("更新包下载完成，正在解析数据......");
                    var patch = JsonConvert.DeserializeObject<UpdatePatch>(result.jsonresult);
                    string patchFolderPath = AppDomain.CurrentDomain.BaseDirectory + "/update/patch";
                    if(!Directory.Exists(patchFolderPath)) {
                        Directory.CreateDirectory(patchFolderPath);
                    }
                    // Only the last segment of the server's file name is kept, so the archive is
                    // written directly into update/patch.
                    string patchFileName = Path.GetFileName(patch.fileName);
                    string patchPath = AppDomain.CurrentDomain.BaseDirectory + "/update/patch/" + patchFileName;
                    //保存压缩包
                    File.WriteAllBytes(patchPath, Convert.FromBase64String(patch.file));
                    AddMsg("更新包解析完成，正在安装补丁 v" + patch.version);
                    //执行替换
                    string tempPath = AppDomain.CurrentDomain.BaseDirectory + "/update/temp/" + Path.GetFileNameWithoutExtension(patchFileName);
                    ICSharpCode.SharpZipLib.Zip.FastZip FZip = new ICSharpCode.SharpZipLib.Zip.FastZip();
                    FZip.ExtractZip(patchPath, tempPath, "");
                    // Extracted files overwrite those in the base folder. The version is saved
                    // only after this step succeeds, so a later failure leaves App.json at the
                    // last patch installed, and the next request starts from there.
                    if(!CopyDirToNewDir(tempPath, AppDomain.CurrentDomain.BaseDirectory)) {
                        AddMsg(lastError);
                        AddMsg("安装已终止！");
                        break;
                    }
                    // Only the temporary folder is removed; the downloaded archive stays in
                    // update/patch.
                    DeleteFile(tempPath);
                    AddMsg("更新包 v" + patch.version + " 安装成功");
                    app.version = patch.version;
                    app.inner_version = dtVersion.Rows[i]["inner_version"].ToString();
                    app.Save();
                    // The label is updated through the dispatcher because this code runs on the
                    // background task.
                    this.Dispatcher.BeginInvoke(new Action(() => {
                        label_version.Content = "当前版本：" + app.version;
                    }));
                }
                AddMsg("*****************************************");
                AddMsg("更新完成，请关闭当前程序！");
            } catch(Exception eee) {
                AddMsg(eee.Message);
            }
        }

        private void button2_Click(object sender, EventArgs e) {
            string path = AppDomain.CurrentDomain.BaseDirectory + "/update/patch";
            updateFileInfo.Clear();
            if(Directory.Exists(path)) {
                DirectoryInfo TheFolder = new DirectoryInfo(path);
                foreach(FileSystemInfo fileInfo in TheFolder.GetFileSystemInfos()) {
                    if(fileInfo is FileInfo) {
                        // Only files with a .zip extension whose names contain "update" are picked
                        // up; both checks ignore case.
                        if(((FileInfo)fileInfo).Extension.ToLower() == ".zip" && ((FileInfo)fileInfo).Name.ToLower().Contains("update")) {
                            updateFileInfo.Add((FileInfo)fileInfo);
                        }
                    }
                }
                if(updateFileInfo.Count == 0) {
                    MessageBox.Show("未找到升级包！", "提示");
                } else {
                    // Archives are applied in the order the folder listing returns them. Copy
                    // results are not checked here, and App.json is left unchanged.
                    foreach(FileInfo fi in updateFileInfo) {
                        string tempPath = AppDomain.CurrentDomain.BaseDirectory + "/update/temp/" + Path.GetFileNameWithoutExtension(fi.Name);
                        ICSharpCode.SharpZipLib.Zip.FastZip FZip = new ICSharpCode.SharpZipLib.Zip.FastZip();
                        FZip.ExtractZip(fi.FullName, tempPath, "");
                        CopyDirToNewDir(tempPath, AppDomain.CurrentDomain.BaseDirectory);
                        DeleteFile(tempPath);
                    }
                }
            } else {
                MessageBox.Show("未找到update文件夹！", "提示");
            }
        }
        /// <summary>
        /// Copies the files of sourcePath first, then recurses into each subfolder, creating
        /// missing target folders and overwriting existing files. An exception stops this call, is
        /// stored in lastError and makes it return false, and the files copied so far stay in
        /// place.
        /// </summary>
        public bool CopyDirToNewDir(string sourcePath, string savePath) {
            if(!Directory.Exists(savePath)) {
                Directory.CreateDirectory(savePath);
            }
            try {
                string[] directories = Directory.GetDirectories(sourcePath);
                string[] files = Directory.GetFiles(sourcePath);
                if(files.Length != 0) {
                    for(int i = 0; i < files.Length; i++) {
                        File.Copy(sourcePath + "\\" + Path.GetFileName(files[i]), savePath + "\\" + Path.GetFileName(files[i]), true);
                    }
                }
                if(directories.Length != 0) {
                    for(int i = 0; i < directories.Length; i++) {
                        string[] subDirectories = Directory.GetDirectories(sourcePath + "\\" + Path.GetFileName(directories[i]));
                        CopyDirToNewDir(sourcePath + "\\" + Path.GetFileName(directories[i]), savePath + "\\" + Path.GetFileName(directories[i]));
                    }
                }
            } catch(Exception eee) {
                lastError = eee.Message;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Decides from the path's attributes whether to delete a whole folder tree or a single
        /// file; GetAttributes throws if the path does not exist.
        /// </summary>
        public void DeleteFile(string path) {
            FileAttributes attr = File.GetAttributes(path);
            if((attr & FileAttributes.Directory) == FileAttributes.Directory) {
                Directory.Delete(path, true);
            } else {
                File.Delete(path);
            }

        }
        /// <summary>
        /// Can be called from the background task: the time-stamped line is added on the list box's
        /// dispatcher, and the list scrolls to it.
        /// </summary>
        public void AddMsg(string msg) {
            listbox_msg.Dispatcher.BeginInvoke(new Action(() => {
                listbox_msg.Items.Add("[ " + DateTime.Now.ToLongTimeString() + "] : " + msg);
                listbox_msg.ScrollIntoView(listbox_msg.Items[listbox_msg.Items.Count - 1]);
            }));
        }

        /// <summary>
        /// After the window closes, the user is asked whether to restart; OK starts dormezo.exe
        /// from the base folder, and any failure to start it is ignored.
        /// </summary>
        private void Window_Closed(object sender, EventArgs e) {
            try {
                if(System.Windows.Forms.MessageBox.Show("是否重启IHAP助手？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.OK) {
                    string path = AppDomain.CurrentDomain.BaseDirectory + "\\dormezo.exe";
                    System.Diagnostics.Process.Start(path);
                }
            } catch(Exception) {
            }
        }
    }
}
