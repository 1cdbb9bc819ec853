' Reads and writes scan settings as INI keys in AppSet\Scan.ini under the application's startup
' folder; the caller picks the section.
Imports DalteTia
Public Class ScanProParam
    Private Shared m_strFileName As String = String.Concat(Application.StartupPath, "\AppSet\Scan.ini")
    Public Enum 扫描参数
        图像颜色 '0
        水平分辨率
        垂直分辨率
        页面大小
        亮度
        对比度

        扫描仪
        扫描仪名
        开始扫描快捷键
        追加扫描快捷键
        替换扫描快捷键
    End Enum
    Public Const DEFSACNNER As String = "默认扫描仪"
    Public Const SHORTCUT As String = "自定义快捷键"

    ''设置参数值
    Public Shared Sub SetParamValue(ByVal strSection As String, ByVal enum1 As 扫描参数, ByVal strVal As String)
        ' The key name is the enum member's name, for example "开始扫描快捷键".
        FileLib.WriteIniKey(m_strFileName, strSection, enum1.ToString, strVal)
    End Sub

    ''获取参数值
    Public Shared Function GetParamValue(ByVal strSection As String, ByVal enum1 As 扫描参数) As String
        Return FileLib.GetIniKey(m_strFileName, strSection, enum1.ToString)
    End Function

End Class
