' Value type that only groups the fields one drag operation carries: the sending list, source and
' target indexes, group, tag and string values.
Imports CommonFun
Imports System.Data.OleDb
#Region "拖拽控件数据类"
<Serializable()> _
Public Structure YWSplitDragData
    Enum 拖拽发送方
        备选房屋列表
        业务房屋列表
    End Enum
    ''' <summary>
    ''' Records which of the two enum lists started the drag.
    ''' </summary>
    Public DragSent As 拖拽发送方
    Public SrcIndex As Integer
    Public DesIndex As Integer
    Public Group As Integer
    Public Tag As Object
    Public Values() As String

End Structure
#End Region
