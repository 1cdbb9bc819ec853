''' <summary>
''' Quick date ranges for CommonFun.GetQuickDateInfo, in the order the pickers list them.
''' </summary>
Public Enum 快速填充日期区间
    今日
    昨日
    本周
    上周
    本月
    上月
    本季
    上季
    本年
    上年
End Enum

''' <summary>
''' How FileSort compares paths; FileName sorts page files by their numeric names, as 结果 does.
''' </summary>
Public Enum SortType
    尾气
    结果
    FileName = 结果
End Enum

Public Enum 修改模式
    新建
    修改
End Enum

Namespace Render
    ''' <summary>
    ''' Remoting channel kinds; the name is also the URL scheme NetInfo builds.
    ''' </summary>
    Public Enum ChannelType
        TCP
        HTTP
        IPC
    End Enum

    ''' <summary>
    ''' Checks a remoting proxy by calling it; False rejects the object.
    ''' </summary>
    Public Delegate Function CheckRemote(ByVal obj As Object) As Boolean
End Namespace
