''' <summary>
''' The small dialogs CellOperation opens (选择性粘贴, 页表大小, 删除页表, 设置页签): labelled boxes laid
''' out top to bottom with OK and Cancel.
''' </summary>
Public Class frm简单对话框
    Inherits Form

    ''' <summary>
    ''' Y position of the next row. Each AddRow moves it down 28 pixels and AddButtons reads it, so
    ''' five rows put the buttons at 12 + 5*28 + 6 = 158.
    ''' </summary>
    Private m_iTop As Integer = 12

    ''' <summary>
    ''' With a label, the label sits at x 12 with width 90 and is moved 3 pixels down to line up
    ''' with the box, and the control goes at 105 with width 110. With an empty label, the control
    ''' starts at 12 with width 200. The control comes back typed as T, so each constructor stores
    ''' it in its field in one line.
    ''' </summary>
    Protected Function AddRow(Of T As Control)(ByVal strLabel As String, ByVal ctrl As T) As T
        If strLabel <> String.Empty Then Controls.Add(New Label With {.Text = strLabel, .Left = 12, .Top = m_iTop + 3, .Width = 90})
        ctrl.Left = If(strLabel = String.Empty, 12, 105)
        ctrl.Top = m_iTop
        ctrl.Width = If(strLabel = String.Empty, 200, 110)
        Controls.Add(ctrl)
        m_iTop += 28
        Return ctrl
    End Function

    ''' <summary>
    ''' Call this after the last AddRow. Button positions and client height come from m_iTop: two
    ''' rows leave it at 68, so the buttons sit at 74 and the client area is 240 by 108.
    ''' </summary>
    Protected Sub AddButtons()
        Dim btnOK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Left = 40, .Top = m_iTop + 6}
        Dim btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Left = 130, .Top = m_iTop + 6}
        Controls.AddRange(New Control() {btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(240, m_iTop + 40)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
    End Sub
End Class

''' <summary>选择性粘贴: PasteType 0 全部, 1 数值, 2 格式.</summary>
Public Class frm选择性粘贴
    Inherits frm简单对话框
    Friend rdoAll, rdoValue, rdoFormat As RadioButton
    Friend ChkboxEqual, ChkBoxignoreNull As CheckBox

    Public Sub New()
        Text = "选择性粘贴"
        ' rdoAll starts checked so that PasteType gives 0 until the user picks another option.
        rdoAll = AddRow(String.Empty, New RadioButton With {.Text = "全部", .Checked = True})
        rdoValue = AddRow(String.Empty, New RadioButton With {.Text = "数值"})
        rdoFormat = AddRow(String.Empty, New RadioButton With {.Text = "格式"})
        ChkboxEqual = AddRow(String.Empty, New CheckBox With {.Text = "等值"})
        ChkBoxignoreNull = AddRow(String.Empty, New CheckBox With {.Text = "跳过空单元"})
        AddButtons()
    End Sub

    Public ReadOnly Property PasteType() As Integer
        Get
            ' rdoValue is tested before rdoFormat, and any other state falls through to 0.
            Return If(rdoValue.Checked, 1, If(rdoFormat.Checked, 2, 0))
        End Get
    End Property
End Class

Public Class frm页表大小
    Inherits frm简单对话框
    Friend txtRow, txtCol As ZALRETO.NumTextBox

    Public Sub New()
        txtRow = AddRow("行数", New ZALRETO.NumTextBox)
        txtCol = AddRow("列数", New ZALRETO.NumTextBox)
        AddButtons()
    End Sub
End Class

Public Class frm删除页表
    Inherits frm简单对话框
    Friend TxtStart, TxtEnd As ZALRETO.NumTextBox

    Public Sub New()
        Text = "删除表页"
        TxtStart = AddRow("起始表页", New ZALRETO.NumTextBox)
        TxtEnd = AddRow("终止表页", New ZALRETO.NumTextBox)
        AddButtons()
    End Sub
End Class

Public Class Frm设置页签
    Inherits frm简单对话框
    Friend TxtSheetLb As TextBox

    Public Sub New()
        Text = "设置页签"
        TxtSheetLb = AddRow("页签名称", New TextBox)
        AddButtons()
    End Sub
End Class
