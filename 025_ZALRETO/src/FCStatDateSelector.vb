' Lets the user pick a statistics date range by typing into two boxes or by choosing a quick range
' from the 快速填充日期区间 enum. Inital must run first; it fills the list, selects its first entry and,
' if FillToday is on, writes that entry's dates. GetStatDate checks the boxes and returns begin
' and end, or Nothing with the reason in LastError.
Imports DalteTia
Imports DalteTia.LogModule

Public Class FCStatDateSelector
    Private m_sLastError As YWMessage
    Private m_bFillToday As Boolean = True

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Public ReadOnly Property LastError() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property
    Public Property FillToday() As Boolean
        Get
            Return m_bFillToday
        End Get
        Set(ByVal Value As Boolean)
            m_bFillToday = Value
        End Set
    End Property

    Public Function Inital() As Boolean
        Dim sRange As String() = [Enum].GetNames(GetType(快速填充日期区间))
        With cmbQuickSelect
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .Items.AddRange(sRange)
            ' Setting SelectedIndex in code raises no SelectionChangeCommitted, hence the explicit
            ' GetDate call.
            .SelectedIndex = 0
        End With
        If m_bFillToday Then GetDate()
        Return True
    End Function
    Public Function GetStatDate() As String()
        Dim sBeginDate As String = txtBegin.Text
        Dim sEndDate As String = txtEnd.Text
        If String.IsNullOrEmpty(sBeginDate) Then
            m_sLastError.Type = 消息类型.信息消息
            m_sLastError.Message = "开始日期为空!"
            m_sLastError.DetailMsg = String.Empty
            Return Nothing
        ElseIf String.IsNullOrEmpty(sEndDate) Then
            m_sLastError.Type = 消息类型.信息消息
            m_sLastError.Message = "结束日期为空!"
            m_sLastError.DetailMsg = String.Empty
            Return Nothing
        ElseIf sBeginDate > sEndDate Then
            m_sLastError.Type = 消息类型.信息消息
            m_sLastError.Message = "开始日期大于结束日期."
            m_sLastError.DetailMsg = String.Empty
            Return Nothing
        End If
        Dim sResult As String()
        ReDim sResult(1)
        sResult(0) = sBeginDate
        sResult(1) = sEndDate
        Return sResult
    End Function

    Private Sub GetDate()

        ' The list index is cast straight to the enum, so an entry's position must equal its
        ' member value; element 0 fills the begin box and element 1 the end box.
        Dim dtVal As Date() = CommonFun.GetQuickDateInfo(CType(cmbQuickSelect.SelectedIndex, 快速填充日期区间))

        txtBegin.Text = Format(dtVal(0), "yyyyMMdd")
        txtEnd.Text = Format(dtVal(1), "yyyyMMdd")

    End Sub

    Private Sub cmbQuickSelect_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbQuickSelect.SelectionChangeCommitted

        GetDate()
    End Sub
End Class
