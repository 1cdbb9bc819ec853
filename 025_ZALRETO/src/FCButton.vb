''' <summary>
''' 按钮样式
''' </summary>
''' <remarks></remarks>
Public Class FCButton
    Inherits System.Windows.Forms.Button
    ''' <summary>
    ''' Defaults to the first enum member, 其他, until it is set.
    ''' </summary>
    Private m_iButtonStyle As ButtonStyle

    ''' <summary>
    ''' Browsable with a description so the style can be picked in the designer's property grid; the
    ''' button only stores the value and does not change its own look here.
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
System.ComponentModel.Description("样式")> _
Public Property FCButtonStyle() As ButtonStyle
        Get
            Return m_iButtonStyle
        End Get
        Set(ByVal Value As ButtonStyle)
            m_iButtonStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' No values are given, so members are numbered from 0 upward in the order listed.
    ''' </summary>
    Public Enum ButtonStyle
        其他
        保存
        确定
        修改
        删除
        打印
        增加
        移除
        查询
        应用
        导出
        关闭
        统计
        上一个
        下一个
        放大
        缩小
        打印设置
        首页
        上一页
        下一页
        尾页
        转到
        预览
    End Enum

End Class
