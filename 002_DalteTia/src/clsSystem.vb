Imports System.Diagnostics
Imports System.Drawing

''' <summary>
''' 系统方面的静态函数,比如获取进程
''' </summary>
''' <remarks></remarks>
Public Class clsSystem

    ''' <summary>
    ''' 只运行一个程序,如果要判断多个客户端的时候需要判断IP,登陆帐号等信息,否则无法区分
    ''' </summary>
    ''' <param name="strAppName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsAppHasRun(ByVal strAppName As String) As Boolean
        ' The calling process counts itself, so this is True only when another process of the
        ' same name also runs.
        Return Not GetSelfAppProcess(strAppName) Is Nothing
    End Function
    ''' <summary>
    ''' 获取自身进程信息,如果在客户端中不运行多个程序的时候使用,如果是服务器端建议不要使用(也可以使用在客户端中运行单个程序的场合),
    ''' 服务端可以使用其它方法鉴定是否运行
    ''' </summary>
    ''' <param name="strAppName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelfAppProcess(ByVal strAppName As String) As Process
        ' iCount 1 requires at least two processes of that name: this one and another.
        Return GetAppProcess(strAppName, 1)
    End Function
    ''' <summary>
    ''' 用于获取其它进程
    ''' </summary>
    ''' <param name="strAppName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOtherAppProcess(ByVal strAppName As String) As Process
        ' iCount 0 returns a process whenever any process of that name exists.
        Return GetAppProcess(strAppName, 0)
    End Function
    ''' <summary>
    ''' 获取进程信息
    ''' </summary>
    ''' <param name="strAppName">进程名称,不包括.exe</param>
    ''' <param name="iCount">允许运行的个数,如果超过iCount则返回第一个进程</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAppProcess(ByVal strAppName As String, ByVal iCount As Integer) As Process
        Dim ps() As Process = Nothing, p As Process = Nothing
        ' Matches every process of that name on the local machine, including other users'
        ' sessions.
        ps = Process.GetProcessesByName(strAppName)
        If Not ps Is Nothing AndAlso ps.Length > iCount Then
            ' Prefers a process other than the calling one. The array order does not follow
            ' start time.
            p = ps(0)
            Dim iSelfId As Integer = Process.GetCurrentProcess().Id
            For Each q As Process In ps
                If q.Id <> iSelfId Then
                    p = q
                    Exit For
                End If
            Next
            Return p
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' 还原指定的窗体
    ''' </summary>
    ''' <param name="hwnd">指定的窗体</param>
    ''' <remarks>还原窗体可以设置为正常显示、缩小、最大化、隐藏等{Public Const SW_SHOW = 5,SW_HIDE = 0,SW_MAXIMIZE = 3,SW_MINIMIZE = 6,SW_RESTORE = 9,SW_SHOWMAXIMIZED = 3,SW_SHOWMINIMIZED = 2,SW_SHOWMINNOACTIVE = 7,SW_SHOWNOACTIVATE = 4}</remarks>
    Public Shared Sub ActiveWindow(ByVal hwnd As Integer)
        WinAPIFun.ShowWindow(hwnd, 9)
    End Sub
#Region "获取字体大小的Dataset数据"
    ''' <summary>
    ''' 获取字体名称的数据集
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFontNameDS() As DataSet
        ' Instance method, unlike the shared helpers above. Both columns hold the family name
        ' in InstalledFontCollection order.
        Dim ds As DataSet = GetBMDS()
        Dim myDr As DataRow = Nothing
        Dim myFonts() As FontFamily
        Using ifc As New System.Drawing.Text.InstalledFontCollection
            myFonts = ifc.Families
        End Using
        With ds.Tables(0)
            For i As Integer = 0 To myFonts.Length - 1
                myDr = .NewRow()
                With myDr
                    .Item("DM") = myFonts(i).Name
                    .Item("MC") = myFonts(i).Name
                End With
                .Rows.Add(myDr)

            Next
        End With
        ds.AcceptChanges()
        Return ds
    End Function
    ''' <summary>
    ''' 返回指定数量的字体大小
    ''' </summary>
    ''' <param name="FontSize">显示字体数(大小)</param>
    ''' <returns></returns>
    Public Function GetFontSizeDS(ByVal FontSize As Integer) As DataSet
        Dim ds As DataSet = GetBMDS()
        Dim myDr As DataRow = Nothing
        With ds.Tables(0)
            ' Rows hold "1" to FontSize as text. Zero or a negative value gives an empty
            ' table.
            For i As Integer = 1 To FontSize
                myDr = .NewRow()
                With myDr
                    .Item("DM") = i.ToString
                    .Item("MC") = i.ToString
                End With
                .Rows.Add(myDr)

            Next
        End With
        ds.AcceptChanges()
        Return ds
    End Function
    ''' <summary>
    ''' 构建一个Dataset类型的数据
    ''' </summary>
    ''' <returns></returns>
    Private Function GetBMDS() As DataSet
        ' Shared shape for both lists: two String columns named DM and MC.
        Dim ds As New DataSet
        ds.Tables.Add(New DataTable())
        With ds.Tables(0)
            .Columns.Add(New DataColumn("DM", GetType(String)))
            .Columns.Add(New DataColumn("MC", GetType(String)))
        End With
        Return ds
    End Function
#End Region
End Class
