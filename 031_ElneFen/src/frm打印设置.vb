' Lists the installed printers through the PrintPro component and restores the last chosen
' printer, paper, color, quality, scale, orientation and margins from an INI file section.
' Confirming writes those settings back. The caller must assign PicPrinter before the form loads,
' because loading fills the printer, color and quality lists from it and only then reads the saved
' values. The paper list depends on the selected printer, so it is rebuilt whenever the printer
' changes. Saving first validates the scale and, when manual margins are in use, the four margin
' fields; only then does it write and close.
Imports PegasusImaging.WinForms.PrintPro3
Imports DalteTia
Public Class frm打印设置
    ''' <summary>
    ''' Set only through PicPrinter. All printer and paper enumeration goes through it, and
    ''' selecting a printer on it changes which printer NumPapers, PaperName and PaperID describe.
    ''' </summary>
    Private m_picPrinter As PegasusImaging.WinForms.PrintPro3.PICPrintPro
    ''' <summary>
    ''' An INI file under the user's My Documents folder. Every read and write in this form uses its
    ''' PRINTSET section.
    ''' </summary>
    Private m_strPrintSetFile As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments _
                                          & "\RaldaRel\DalteTia\SysParamSet.ini"
    Private Const PRINTPARAM As String = "PrintParam"
    Private Const PRINTER As String = "Printer"          '打印机配置项名
    Private Const PAGESIZE As String = "PageSize"        '纸型配置项名
    Private Const COLOR As String = "Color"              '颜色配置项
    Private Const QUALITY As String = "Quality"          '质量配置项
    Private Const PRINTSCALE As String = "PrintScale"    '打印比例配置项
    Private Const ORIENTATION As String = "Orientation"  '方向配置项
    Private Const AUTOMAGIN As String = "AutoMargin"     '自动边距
    Private Const LEFTMARGIN As String = "LeftMargin"    '左边距
    Private Const RIGHTMARGIN As String = "RightMargin"  '右边距
    Private Const UPMARGIN As String = "UpMargin"        '上边距
    Private Const DOWNMARGIN As String = "DownMargin"    '下边距

    Private Const PRINTSET As String = "PrintSet"
    ''' <summary>
    ''' Must be assigned before the form is shown, since the Load handler enumerates printers on it
    ''' straight away.
    ''' </summary>
    Public WriteOnly Property PicPrinter() As PegasusImaging.WinForms.PrintPro3.PICPrintPro
        Set(ByVal value As PegasusImaging.WinForms.PrintPro3.PICPrintPro)
            m_picPrinter = value
        End Set
    End Property
    ''' <summary>
    ''' Fills the printer combo in the component's order, so combo index i always stands for printer
    ''' number i + 1. Errors are shown rather than thrown, so the form still opens with whatever
    ''' lists were filled.
    ''' </summary>
    Private Sub GetParamValue()
        Try
            '初始化打印机
            Dim i As Integer
            Dim iPrCount As Integer = m_picPrinter.NumPrinters
            With Me.combo打印机
                .BeginUpdate()
                For i = 0 To iPrCount - 1
                    ' SelectPrinter is 1-based here, hence i + 1. For example, with 3 printers,
                    ' combo items 0..2 come from printers 1..3.
                    m_picPrinter.SelectPrinter(i + 1)
                    .Items.Add(m_picPrinter.PrinterName)
                Next
                .EndUpdate()
            End With
            Dim ds As DataSet
            '初始化颜色
            ds = New DataSet
            ds.Tables.Add(New DataTable)
            With ds.Tables(0)
                .Columns.Add(New DataColumn("Name", GetType(System.String)))
                .Columns.Add(New DataColumn("ID", GetType(System.String)))
            End With
            With ds.Tables(0).Rows
                .Clear()
                .Add(New String() {"彩色", "2"})
                .Add(New String() {"黑白", "1"})
            End With
            With Me.combo颜色
                ' Copy gives the color combo its own table. Without it, clearing and refilling the
                ' same table for quality below would also replace the color entries.
                .DataSource = ds.Tables(0).Copy.DefaultView
                .DisplayMember = "Name"
                .ValueMember = "ID"
            End With

            '初始化质量
            With ds.Tables(0).Rows
                .Clear()
                .Add(New String() {"低", "-2"})
                .Add(New String() {"中", "-3"})
                .Add(New String() {"高", "-4"})
            End With
            With Me.combo质量
                .DataSource = ds.Tables(0).Copy.DefaultView
                .DisplayMember = "Name"
                .ValueMember = "ID"
            End With
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the paper list for the selected printer. The ID column holds PaperID, so
    ''' SelectedValue can be matched against the saved PAGESIZE key. With no printer selected, the
    ''' paper list is left as it was.
    ''' </summary>
    Private Sub GetPrinterPaper()
        Dim iPage As Integer = Me.combo打印机.SelectedIndex

        If iPage < 0 Then
            Exit Sub
        End If

        Dim dsPaper As DataSet = New DataSet
        dsPaper.Tables.Add(New DataTable)
        With dsPaper.Tables(0)
            .Columns.Add(New DataColumn("Name", GetType(System.String)))
            .Columns.Add(New DataColumn("ID", GetType(System.String)))
        End With
        With m_picPrinter
            ' Uses the same 0-based combo index to 1-based printer mapping as GetParamValue.
            .SelectPrinter(iPage + 1)
            Dim iNumPaper As Integer = .NumPapers
            Dim i As Integer
            Dim dr As DataRow
            For i = 0 To iNumPaper - 1
                dr = dsPaper.Tables(0).NewRow()
                dr("Name") = .PaperName(i)
                dr("ID") = .PaperID(i)
                dsPaper.Tables(0).Rows.Add(dr)
            Next
            With Me.combo纸型
                .DataSource = dsPaper.Tables(0).Copy.DefaultView
                .DisplayMember = "Name"
                .ValueMember = "ID"
            End With
        End With
    End Sub
    ''' <summary>
    ''' Pushes each saved key into its control. Printer must come before paper, and the auto-margin
    ''' flag must come before the margin boxes' read-only state.
    ''' </summary>
    Private Sub GetPrintSet()
        Dim strParam As String
        Dim bFine As Boolean
        With Me
            '打印机
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PRINTER)
            ' Only a number below the item count is applied. For example, with 2 printers, "1"
            ' selects the second and "2" is ignored. A saved "-1", written when nothing was
            ' selected, passes and leaves no selection.
            bFine = strParam <> String.Empty AndAlso IsNumeric(strParam) AndAlso CInt(strParam) < .combo打印机.Items.Count
            If bFine Then
                .combo打印机.SelectedIndex = CInt(strParam)
            End If
            ' Must run after the printer is restored and before the paper value is set, because
            ' the paper combo only holds papers of the selected printer. If no printer is selected
            ' it returns early, and the saved paper cannot be restored.
            Call GetPrinterPaper()

            '纸型
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PAGESIZE)
            .combo纸型.SelectedValue = strParam

            '颜色
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, COLOR)
            .combo颜色.SelectedValue = strParam

            '质量
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, QUALITY)
            .combo质量.SelectedValue = strParam

            '打印比例
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PRINTSCALE)
            bFine = strParam <> String.Empty AndAlso IsNumeric(strParam)
            If bFine Then
                .txt比例.Text = strParam
            End If

            '方向
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, ORIENTATION)
            ' Only "2" selects rbt横向. An empty or any other value falls back to rbt纵向, matching
            ' the "1"/"2" pair that SetPrintSet writes.
            If strParam = "2" Then
                .rbt横向.Checked = True
            Else
                .rbt纵向.Checked = True
            End If

            '边距
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, AUTOMAGIN)
            .chk自动边距.Checked = strParam = "1"
            ' Called explicitly because setting Checked to the value it already has raises no
            ' CheckedChanged, which would leave the read-only state unset.
            Call SetPrintMargin(Not .chk自动边距.Checked)

            ' Margin texts are loaded even when auto margin is on, so the boxes show the last
            ' manually saved values.
            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, LEFTMARGIN)
            .txtLeft.Text = strParam

            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, RIGHTMARGIN)
            .txtRight.Text = strParam

            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, UPMARGIN)
            .txtUp.Text = strParam

            strParam = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, DOWNMARGIN)
            .txtDown.Text = strParam
        End With
    End Sub

    ''' <summary>
    ''' Writes the current control state to the INI section. It is called only from SetCurPrintSet,
    ''' after validation.
    ''' </summary>
    Private Sub SetPrintSet()
        With Me
            '打印机
            Dim strParam As String = .combo打印机.SelectedIndex
            FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, PRINTER, strParam)
            '纸型
            strParam = .combo纸型.SelectedValue
            FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, PAGESIZE, strParam)

            '颜色
            strParam = .combo颜色.SelectedValue
            FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, COLOR, strParam)

            '质量
            strParam = .combo质量.SelectedValue
            FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, QUALITY, strParam)

            '打印比例
            strParam = .txt比例.Text
            FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, PRINTSCALE, strParam)

            '方向
            If .rbt纵向.Checked Then
                strParam = "1"
            Else
                strParam = "2"
            End If
            FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, ORIENTATION, strParam)

            '边距
            If .chk自动边距.Checked Then
                FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, AUTOMAGIN, "1")
            Else
                FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, AUTOMAGIN, "0")

                strParam = .txtLeft.Text
                FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, LEFTMARGIN, strParam)

                strParam = .txtRight.Text
                FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, RIGHTMARGIN, strParam)

                strParam = .txtUp.Text
                FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, UPMARGIN, strParam)

                strParam = .txtDown.Text
                FileLib.WriteIniKey(m_strPrintSetFile, PRINTSET, DOWNMARGIN, strParam)
            End If
        End With
    End Sub
    Private Sub Beloaded()
        Call GetParamValue()                         '初始化控件的初值
        GetPrintSet()
    End Sub
    ''' <summary>
    ''' Validates the scale first, then the margins, stopping at the first failure with a warning
    ''' and leaving the form open. Only when everything passes does it save and close.
    ''' </summary>
    Private Sub SetCurPrintSet()
        With Me
            Dim strParam As String

            '打印比例
            strParam = Me.txt比例.Text
            If strParam = String.Empty Then
                MessageShow.ShowMsg("打印比例不能为空!", MessageShow.MsgStyle.Warning)
                Exit Sub
            ElseIf Not System.Text.RegularExpressions.Regex.IsMatch(strParam, "(^0\.(0[1-9]|[1-9]\d?)$)|^1$") Then
                MessageShow.ShowMsg("打印比例应为大于0小于1的小数，小数点后两位!", MessageShow.MsgStyle.Warning)
                Exit Sub
            End If

            '边距
            If Not .chk自动边距.Checked Then
                '左边距
                strParam = Me.txtLeft.Text
                ' Margins are checked only when they are editable. IsNumeric also accepts values
                ' such as "-3" or "1.5", since no range is checked here.
                If Not IsNumeric(strParam) Then
                    MessageShow.ShowMsg("左边距为非数字!", MessageShow.MsgStyle.Warning)
                    Exit Sub
                End If

                '右边距
                strParam = Me.txtRight.Text
                If Not IsNumeric(strParam) Then
                    MessageShow.ShowMsg("右边距为非数字!", MessageShow.MsgStyle.Warning)
                    Exit Sub
                End If

                '上边距
                strParam = Me.txtUp.Text
                If Not IsNumeric(strParam) Then
                    MessageShow.ShowMsg("上边距为非数字!", MessageShow.MsgStyle.Warning)
                    Exit Sub
                End If

                '下边距
                strParam = Me.txtDown.Text
                If Not IsNumeric(strParam) Then
                    MessageShow.ShowMsg("下边距为非数字!", MessageShow.MsgStyle.Warning)
                    Exit Sub
                End If

            End If

        End With

        SetPrintSet()
        Me.Close()
    End Sub
    ''' <summary>
    ''' True makes the four margin boxes writable and False makes them read-only; their text is kept
    ''' either way.
    ''' </summary>
    Private Sub SetPrintMargin(ByVal bEditable As Boolean)
        With Me
            .txtLeft.ReadOnly = Not bEditable
            .txtRight.ReadOnly = Not bEditable
            .txtUp.ReadOnly = Not bEditable
            .txtDown.ReadOnly = Not bEditable
        End With
    End Sub
    Private Sub frm打印设置_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Beloaded()
    End Sub
    Private Sub btn设置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn设置.Click
        SetCurPrintSet()
    End Sub
    ''' <summary>
    ''' Closes without writing, so the INI file keeps its prior values.
    ''' </summary>
    Private Sub btn取消_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn取消.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only on a user choice, not when GetPrintSet sets
    ''' SelectedIndex in code. That is why GetPrintSet calls GetPrinterPaper itself.
    ''' </summary>
    Private Sub combo打印机_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combo打印机.SelectionChangeCommitted
        Call GetPrinterPaper()
    End Sub

    ''' <summary>
    ''' Keeps the margin boxes' read-only state in step with the checkbox whenever its value
    ''' actually changes, including changes made by GetPrintSet.
    ''' </summary>
    Private Sub chk自动边距_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk自动边距.CheckedChanged
        Call SetPrintMargin(Not chk自动边距.Checked)
    End Sub

End Class
