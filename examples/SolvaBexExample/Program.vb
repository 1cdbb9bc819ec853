''' <summary>
''' Hosts the SolvaBex report forms: writes two .cll reports (with their .xml configs) built by
''' CellOperation.CreateCellAndConfig from a small house list into a temp folder, opens
''' FrmLocalCellManage.Beloaded on that folder, and the button below runs RunView (the filled report) on
''' the first one. Report data comes from the house list through the host's IGetData.
''' </summary>
Module Program
    ''' <summary>The host's data access: every report SQL is answered with the in-memory house list.</summary>
    Private Class MemoryData
        Implements IGetData
        Private ReadOnly m_dt As DataTable
        Private m_sLastError As DalteTia.LogModule.YWMessage

        Public Sub New(ByVal dt As DataTable)
            m_dt = dt
        End Sub

        Public Function GetDataFromDB(ByVal strSQLs() As String) As DataSet Implements IGetData.GetDataFromDB
            Dim ds As New DataSet
            For i As Integer = 0 To strSQLs.Length - 1
                Dim dt As DataTable = m_dt.Copy()
                dt.TableName = "Table" & i
                ds.Tables.Add(dt)
            Next
            Return ds
        End Function

        Public ReadOnly Property LastError() As DalteTia.LogModule.YWMessage Implements IGetData.LastError
            Get
                Return m_sLastError
            End Get
        End Property
    End Class

    Sub Main()
        Application.EnableVisualStyles()
        Dim dt As New DataTable("FW")
        dt.Columns.Add("FWBH", GetType(String))
        dt.Columns.Add("ZL", GetType(String))
        dt.Columns.Add("MJ", GetType(Double))
        dt.Rows.Add("007", "幸福路1号", 88.5)
        dt.Rows.Add("012", "和平街20号", 120.25)
        dt.Rows.Add("015", "和平街22号", 96.0)
        Dim dsUser As New DataSet
        dsUser.Tables.Add(dt)
        DataAccess.MyDataAccess = New MemoryData(dt)

        ' Beloaded lists the .cll files of the folder's subfolders.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "SolvaBexExample")
        Dim strReportDir As String = Path.Combine(strDir, "房屋报表")
        Directory.CreateDirectory(strReportDir)
        Dim strFirst As String = Nothing
        For Each strName As String In New String() {"房屋清单", "房屋面积"}
            Dim strFile As String = Path.Combine(strReportDir, strName & CellOperation.FileExtend)
            Dim co As New CellOperation With {.IsAskSave = False, .MyCell = New AxCELL50Lib.AxCell}
            co.ConfigData = co.CreateCellAndConfig(strFile, dsUser)
            If Not co.FileOpen(strFile) OrElse Not co.FileSave(strFile) Then MsgBox(co.LastError)
            If strFirst Is Nothing Then strFirst = strFile
        Next

        Dim frm As New FrmLocalCellManage With {.Text = "本地表单管理 - " & strDir}
        Dim btnView As New Button With {.Text = "填报预览 (RunView): 房屋清单", .Dock = DockStyle.Bottom, .Height = 28}
        frm.Controls.Add(btnView)
        AddHandler btnView.Click, Sub()
                                      Dim co As New CellOperation With {.MyCell = New AxCELL50Lib.AxCell}
                                      If Not co.FileOpen(strFirst) OrElse Not co.RunView(False) Then MsgBox(co.LastError)
                                  End Sub
        If Not frm.Beloaded(strDir) Then MsgBox(frm.LastError.Message)
        Application.Run(frm)
    End Sub
End Module
