Imports System.Runtime.Serialization

Public Class ClsDataSourceTests
    ''' <summary>
    ''' The three rows are in the order XH 3, 1, 2, and 甲 appears twice, so row order, renumbering
    ''' and distinct values can each be told apart.
    ''' </summary>
    Private Shared Function NewTable() As DataTable
        Dim dt As New DataTable("T")
        dt.Columns.Add("XH", GetType(Integer))
        dt.Columns.Add("MC", GetType(String))
        dt.Rows.Add(3, "甲")
        dt.Rows.Add(1, "乙")
        dt.Rows.Add(2, "甲")
        ' AcceptChanges marks every row Unchanged. CompareDataSet therefore starts with no
        ' differences, and later edits show up as modified, deleted or added rows.
        dt.AcceptChanges()
        Return dt
    End Function

    <Fact>
    Public Sub RowsMoveAndAreNumberedInViewOrder()
        Dim dt As DataTable = NewTable()
        Dim dv As DataView = dt.DefaultView
        ' Moving row 0 down swaps it with the next row and returns its new index, 1, so 乙 is now
        ' the first row.
        Assert.Equal(1, clsDataSource.MoveRow(0, dv, clsDataSource.移动方向.向下移))
        Assert.Equal("乙", dt.Rows(0)("MC"))
        ' Row 2 is the last row, so moving it down leaves it at index 2.
        Assert.Equal(2, clsDataSource.MoveRow(2, dv, clsDataSource.移动方向.下移))
        ' 顺序编号 writes 1, 2, 3 into XH in the current row order, replacing 3, 1, 2.
        clsDataSource.SetColValue(dt, "XH", clsDataSource.编号设置方式.顺序编号)
        Assert.Equal(New Object() {1, 2, 3}, (From r As DataRow In dt.Rows Select r("XH")).ToArray())
    End Sub

    <Fact>
    Public Sub RowsMoveByEditInFilteredViewsAndPastNewRows()
        Dim dt As DataTable = NewTable()
        ' This view shows only the 甲 rows, which are table rows 0 and 2.
        Dim dv As New DataView(dt, "MC = '甲'", "", DataViewRowState.CurrentRows)
        Assert.Equal(2, clsDataSource.MoveRowEdit(1, dv, clsDataSource.移动方向.下移))
        dt.Rows.Add(4, "丁")
        dt.Rows.Add(5, "戊")
        dt.Rows.Add(6, "己")
        ' The new rows XH 4, 5 and 6 sit at indexes 3 to 5. Moving index 4 up returns 3 and puts 5
        ' before 4, while the first three rows keep 3, 1, 2.
        Assert.Equal(3, clsDataSource.MoveRowEdit(4, dt.DefaultView, clsDataSource.移动方向.上移))
        Assert.Equal(New Object() {3, 1, 2, 5, 4, 6}, (From r As DataRow In dt.Rows Select r("XH")).ToArray())
    End Sub

    <Fact>
    Public Sub FiltersDeleteKeepAndDistinct()
        Dim dt As DataTable = NewTable()
        ' Distinct values come back in the order they first appear. An unknown column name gives
        ' Nothing.
        Assert.Equal(New Object() {"甲", "乙"}, clsDataSource.GetDistinctColValue(dt, "MC"))
        Assert.Null(clsDataSource.GetDistinctColValue(dt, "NONE"))
        ' DeleteFilterRow removes the rows that match the filter. KeepFilterRow, two lines down,
        ' removes every row that does not match.
        clsDataSource.DeleteFilterRow(dt, "MC = '乙'", True)
        Assert.Equal(2, dt.Rows.Count)
        clsDataSource.KeepFilterRow(dt, "XH = 2", True)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(2, dt.Rows(0)("XH"))
        ' 只读 returns a view over the same table, not over a copy of it.
        Dim dv As DataView = clsDataSource.GetDesDataSrc(dt, clsDataSource.数据源.只读)
        Assert.Same(dt, dv.Table)
    End Sub

    <Fact>
    Public Sub EmptyCopyLeavesTheSourceTableAndItsDataSetAlone()
        Dim dt As DataTable = NewTable()
        ' GetDTChg returns a table with the source's columns and no rows.
        Assert.Equal(New String() {"XH", "MC"}, (From c As DataColumn In clsDataSource.GetDTChg(dt).Columns Select c.ColumnName).ToArray())
        Dim ds As New DataSet
        ds.Tables.Add(dt)
        ' Once the table belongs to a DataSet, the call still returns no rows and leaves the
        ' DataSet's EnforceConstraints at True.
        Assert.Equal(0, clsDataSource.GetDTChg(dt).Rows.Count)
        Assert.True(ds.EnforceConstraints)
    End Sub

    <Fact>
    Public Sub CompareDataSetReportsEachChange()
        Dim ds As New DataSet
        ds.Tables.Add(NewTable())
        Assert.False(clsDataSource.CompareDataSet(ds))
        ds.Tables(0).Rows(0)("MC") = "丙"
        ds.Tables(0).Rows(1).Delete()
        ds.Tables(0).Rows.Add(4, "丁")
        ' The table now has one modified value, one deleted row and one added row. The report
        ' names the changed field with its old and new values, gives the operation type of the
        ' deletion, and lists the added row's fields.
        Assert.True(clsDataSource.CompareDataSet(ds))
        Dim strReport As String = clsDataSource.DsCompareResult
        Assert.Contains("字段MC由甲改为丙", strReport)
        Assert.Contains("操作类型：删除", strReport)
        Assert.Contains("MC：丁", strReport)
    End Sub

    <Fact>
    Public Sub DataSetSerialisesAndForeignTypesAreRefused()
        Dim ds As New DataSet
        ds.Tables.Add(NewTable())
        ' The round trip through bytes keeps the table name, the row count and the row order.
        Dim copy As DataSet = clsDataSource.DeserializeDataSet(clsDataSource.SerializeDataSet(ds))
        Assert.Equal(3, copy.Tables("T").Rows.Count)
        Assert.Equal("乙", copy.Tables("T").Rows(1)("MC"))
        Dim ms As New MemoryStream
        ' This BinaryFormatter stream holds a DirectoryInfo instead of a DataSet, and
        ' DeserializeDataSet answers it with a SerializationException.
        Call New Formatters.Binary.BinaryFormatter().Serialize(ms, New DirectoryInfo("."))
        Assert.Throws(Of SerializationException)(Function() clsDataSource.DeserializeDataSet(ms.ToArray()))
    End Sub
End Class

Public Class FileLibTests
    ''' <summary>
    ''' The folder name is unique, and xUnit builds a new instance of the class for each test, so
    ''' each test gets a folder of its own.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "DalteTiaTests_" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub BlocksWriteBackAndCompareByMD5()
        Dim strSrc As String = Path.Combine(m_strDir, "src.bin")
        Dim strDes As String = Path.Combine(m_strDir, "des.bin")
        Try
            ' The buffer is 12 MiB, with every 4096th byte set to i Mod 251 so the content is not
            ' all zeros.
            Dim bytes(12 * 1024 * 1024 - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1 Step 4096
                bytes(i) = CByte(i Mod 251)
            Next
            Assert.True(FileLib.WriteFile(bytes, strSrc))
            ' BlockFile cuts at 10 MiB, so 12 MiB gives two blocks of 10 MiB and 2 MiB.
            Dim blocks()() As Byte = FileLib.BlockFile(strSrc)
            Assert.Equal(2, blocks.Length)
            Assert.Equal(10 * 1024 * 1024, blocks(0).Length)
            ' The destination starts at 13 MiB plus one byte, longer than the source. The block
            ' write must leave it at exactly the source length for the MD5 comparison to match.
            File.WriteAllBytes(strDes, New Byte(13 * 1024 * 1024) {})
            Assert.True(FileLib.WriteFile(blocks, strDes))
            Assert.True(FileLib.FileCompare(strSrc, strDes))
            ' Both files are opened for reading only, so a file compared with itself is equal.
            Assert.True(FileLib.FileCompare(strSrc, strSrc))
            Assert.True(FileLib.FileCompare2(strSrc, strSrc))
            ' Byte 4096 held 4096 Mod 251, which is 80. Setting it to zero makes the rewritten
            ' destination differ from the source.
            bytes(4096) = 0
            Assert.True(FileLib.WriteFile(bytes, strDes))
            Assert.False(FileLib.FileCompare(strSrc, strDes))
            ' Writing two bytes over a 12 MiB file leaves a 2-byte file, so WriteFile replaces the
            ' old content rather than writing over its start.
            Assert.True(FileLib.WriteFile(New Byte() {1, 2}, strDes))
            Assert.Equal(2L, New FileInfo(strDes).Length)
        Finally
            ' This test never creates m_strDir itself, so the folder exists only because WriteFile
            ' created it for src.bin.
            Directory.Delete(m_strDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub AppSettingIsWrittenIntoTheConfigFile()
        Dim strConfig As String = Path.Combine(m_strDir, "app.config")
        Try
            Directory.CreateDirectory(m_strDir)
            File.WriteAllText(strConfig, "<configuration><appSettings><add key=""A"" value=""1"" /></appSettings></configuration>")
            ' An existing key has its value replaced, and a missing key is added as a new add
            ' element.
            FileLib.SetAppValue(strConfig, "A", "2")
            FileLib.SetAppValue(strConfig, "B", "3")
            Dim strText As String = File.ReadAllText(strConfig)
            Assert.Contains("<add key=""A"" value=""2"" />", strText)
            Assert.Contains("<add key=""B"" value=""3"" />", strText)
            Assert.True(FileLib.IsFileExists(strConfig))
            ' 任意 accepts a folder, while 文件 requires a file, so the same folder fails the next
            ' check.
            Assert.True(FileLib.IsFileExists(m_strDir, FileLib.路径判断条件.任意))
            Assert.False(FileLib.IsFileExists(m_strDir, FileLib.路径判断条件.文件))
            Assert.True(FileLib.GetDirFileNames(m_strDir, New ArrayList, m_strDir, True))
        Finally
            Directory.Delete(m_strDir, True)
        End Try
    End Sub
End Class

Public Class DeviceAndLogTests
    <Fact>
    Public Sub CardReadWithoutReaderFailsCleanly()
        Dim service As IIDCardService = New IDCardServiceImplV2()
        Dim info As IDCardInfo = Nothing
        ' With no reader driver present, the read returns False. LastError is then of type 错误, and
        ' its message mentions 驱动.
        Assert.False(service.ReadIDCardInfoExt(info))
        Assert.Equal(消息类型.错误, service.LastError.Type)
        Assert.Contains("驱动", service.LastError.Message)
    End Sub

    <Fact>
    Public Sub WriteLogPutsTypeMessageAndDetailInAppLog()
        ' The unique mark lets the assertion find this call's entry among earlier log lines.
        Dim strMark As String = Guid.NewGuid().ToString("N")
        MessageShow.WriteLog(New YWMessage() With {.Type = 消息类型.Warning, .Message = "写日志" & strMark, .DetailMsg = "细节"})
        Dim strLog As String
        ' FileShare.ReadWrite lets the test read Applog.txt even if the logger still holds it open
        ' for writing.
        Using fs As New FileStream("Applog.txt", FileMode.Open, FileAccess.Read, FileShare.ReadWrite), sr As New StreamReader(fs)
            strLog = sr.ReadToEnd()
        End Using
        ' The Warning type is written as [警告], followed by the message and the detail, separated
        ' by spaces.
        Assert.Contains("[警告] 写日志" & strMark & " 细节", strLog)
    End Sub

    ''' <summary>
    ''' Because the class derives from MarshalByRefObject, remoting hands callers a proxy to the
    ''' single registered instance.
    ''' </summary>
    Public Class Echo
        Inherits MarshalByRefObject
        Public Function Hello() As Integer
            Return 42
        End Function
    End Class

    <Fact>
    Public Sub RemoteObjectIsReachedOverIpc()
        ' The IPC url takes host:port as its port name.
        Dim strPort As String = Diagnostics.Process.GetCurrentProcess().Id.ToString()
        System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(New System.Runtime.Remoting.Channels.Ipc.IpcChannel("localhost:" & strPort), False)
        System.Runtime.Remoting.RemotingConfiguration.RegisterWellKnownServiceType(GetType(Echo), "echo", System.Runtime.Remoting.WellKnownObjectMode.Singleton)
        ' The last argument is a test applied to the fetched object. Here it calls Hello across
        ' the IPC channel and expects 42.
        Dim obj As Object = Render.NetInfo.GetReomteObject("IPC", "localhost", strPort, "echo", GetType(Echo), Function(o) CType(o, Echo).Hello() = 42)
        Assert.True(obj IsNot Nothing, Render.NetInfo.LastError.Message)
    End Sub
End Class
