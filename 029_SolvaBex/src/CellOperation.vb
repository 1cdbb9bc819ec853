Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports DalteTia
Imports DalteTia.LogModule
Imports DalteTia.PDF417

''' <summary>
''' Wraps the grid control held in m_myCell together with a three-table configuration DataSet that
''' is saved as an .xml file beside each .cll report. The three tables hold parameters, one SQL
''' source per row, and cell-to-field mappings. Editing methods act on the current selection of the
''' current sheet. Row, column and sheet inserts or deletes are mirrored into the configuration
''' through ReSetDs so the mappings keep pointing at the same cells. Filling runs the configured SQL
''' with parameter values substituted and writes the results into the mapped cells, growing rows or
''' sheets for multi-record sources.
''' </summary>
Public Class CellOperation
#Region "字段"
    ''' <summary>
    ''' The grid control that nearly every member dereferences, so MyCell must be assigned before
    ''' any other call. Sheet indexes passed to it are 0-based, while rows and columns used
    ''' throughout this class start at 1.
    ''' </summary>
    Private m_myCell As AxCELL50Lib.AxCell

#Region "文件常量"
    ''' <summary>
    ''' Dialog description and filter used by open and save. FileExtend and XMLExtend are swapped by
    ''' plain text replacement to find the configuration file paired with a report, so report.cll
    ''' pairs with report.xml.
    ''' </summary>
    Private Const FileType As String = "cll文件"
    Private Const FileFilter As String = "*.cll"
    Public Const FileExtend As String = ".cll"
    Public Const XMLExtend As String = ".xml"
    ''' <summary>
    ''' IsModified reports any control file name containing this text as unmodified, so SaveCurSheet
    ''' never asks to save such files.
    ''' </summary>
    Private Const DataExtend As String = ".dat"     '用于判断是否为数据数据文件
#End Region
    ''' <summary>
    ''' Path of the open report, or the literal 新报表 after FileNew. FileSave and FileSaveView treat
    ''' that literal as having no name yet and route to Save As.
    ''' </summary>
    Private m_strCurFileName As String
    Private m_strFillDataFileName As String

    ''' <summary>
    ''' Plain-text message of the most recent failure, read through LastError. Most failing methods
    ''' set it before returning False. The Cancel branch of SaveCurSheet and the cancel path of
    ''' GetParamValue set it to String.Empty, so callers can tell a user cancel from a real error.
    ''' </summary>
    Private m_strLastError As String
    ''' <summary>
    ''' Blank template path beside the executable. It is written when MyCell is assigned, reopened
    ''' by FileNew, and copied to any path that FileOpen is asked to open when that path does not
    ''' exist yet.
    ''' </summary>
    Private m_strTmpFilePath As String = Application.StartupPath & "\blank.cll"

#Region "配置数据集"
    ''' <summary>
    ''' Live configuration for the open report. Table 0 holds the parameter names (CS). Table 1
    ''' holds one SQL source per row, keyed by sheet BYXH and table number BXH. Table 2 holds one
    ''' mapped cell per row, with sheet BYXH, row HH and column LH. It is built by CreateNewSetXML
    ''' or loaded by OpenSetXML.
    ''' </summary>
    Private m_dsSet As DataSet
    ''' <summary>
    ''' When a caller supplies a DataSet through ConfigData, FileOpen uses it directly instead of
    ''' reading the .xml file that sits beside the report.
    ''' </summary>
    Private m_dsConfig As DataSet
#End Region

    ''' <summary>
    ''' Parameter values, typed by the user in GetParamValue or set by the caller. They are matched
    ''' by index to m_strCellParamName, so GetData replaces name j with value j in every SQL.
    ''' </summary>
    Private m_objCellParamValue() As Object             '单元格参数值
    ''' <summary>
    ''' Parameter names copied from the CS column of configuration table 0 by SetParamName, in row
    ''' order.
    ''' </summary>
    Private m_strCellParamName() As String              '单元格参数名

    Private m_bFillData As Boolean                      '是否填充数据
    ''' <summary>
    ''' When False, SaveCurSheet never prompts. New, open and close then proceed without saving
    ''' whatever has changed.
    ''' </summary>
    Private m_bIsAskSave As Boolean = True              '是否询问保存

    ''' <summary>
    ''' Threshold for the comma-separated :房屋ID value. More items than this make GetData run each
    ''' SQL that uses the parameter in batches and merge the batch results.
    ''' </summary>
    Private Const MaxIDs As Integer = 900               '房屋ID的最大个数

    ''' <summary>
    ''' Structured error with a type, a message and a detail. FillSheetData writes it to the log and
    ''' copies its message into m_strLastError when a fill fails.
    ''' </summary>
    Private m_sLastError As YWMessage
    ''' <summary>
    ''' Optional margins that SetPrinter applies before every print or preview. Negative sides are
    ''' clamped to zero.
    ''' </summary>
    Private m_pPrintMargin As PrintMargin

    ''' <summary>
    ''' When True, empty values still overwrite cells, and FillSheetData passes every mapped cell
    ''' through ClearSheetData first. When False, SetCellValue skips empty values and leaves the
    ''' previous cell content.
    ''' </summary>
    Private m_bReplaceWhenEmpty As Boolean = True

    ''' <summary>
    ''' Caller-supplied data. When it is set, GetDataBySQLs returns it unchanged instead of
    ''' querying. Its tables are then read by position, so they must be ordered like the SQL rows in
    ''' configuration table 1.
    ''' </summary>
    Private m_dsUser As DataSet

#End Region

#Region "枚举"
    ''' <summary>
    ''' Export and import format selector. FileImpFile has branches only for the text, Excel and CSV
    ''' members, so asking it to import PDF or HTML leaves its result at 0 and returns False.
    ''' </summary>
    Public Enum 文件类型
        文本文件 = 1
        CSV文件 = 2
        PDF文件 = 3
        Excel文件 = 4
        Html文件 = 5
    End Enum
    ''' <summary>
    ''' Font style bit values. The control stores a cell's style as their sum. GetFontStyle tests
    ''' single bits with Mod, and SetFontSize adds or subtracts a bit value.
    ''' </summary>
    Public Enum 字体样式
        普通 = 0
        粗体 = 2
        斜体 = 4
        下划线 = 8
        删除线 = 16
    End Enum

    ''' <summary>
    ''' Line placement passed to DrawGridLine and ClearGridLine for the current selection.
    ''' </summary>
    Public Enum 绘画类型
        网格线 = 0
        边框线 = 1
        左表格线 = 2
        右表格线 = 3
        上表格线 = 4
        下表格线 = 5
        左斜线 = 6
        右斜线 = 7
    End Enum

    Public Enum 对象
        行 = 0
        列 = 1
        表页 = 2
    End Enum

    ''' <summary>
    ''' Operation codes used by SheetOperator for rows, columns and sheets, and by FormatPicture for
    ''' images.
    ''' </summary>
    Public Enum 操作
        插入 = &H0
        删除 = &H1
        追加 = &H2
        隐藏 = &H3
        取消隐藏 = &H4
    End Enum

    Public Enum 位置
        行 = 0
        列 = 1
        表 = 2
    End Enum

    ''' <summary>
    ''' ReSetDs needs only these two. Appending adds cells after every existing one and hiding moves
    ''' nothing, so neither changes the position of a mapped cell.
    ''' </summary>
    Public Enum 操作方法
        插入 = &H0
        删除 = &H1
    End Enum

    ''' <summary>
    ''' Horizontal values use the low bits (1, 2, 4) and vertical ones the higher bits (8, 16, 32),
    ''' so a stored alignment is a sum. GetAlignW keeps value Mod 8 and GetAlignH keeps the rest.
    ''' Example: 36 is 水平居中 plus 垂直居中 and splits into 4 and 32.
    ''' </summary>
    Public Enum 对齐方式
        默认 = 0
        左对齐 = 1
        右对齐 = 2
        水平居中 = 4
        居上对齐 = 8
        居下对齐 = 16
        垂直居中 = 32
        居左对齐 = 左对齐
        水平居左 = 左对齐
        居右对齐 = 右对齐
        水平居右 = 右对齐
        居中 = 水平居中
    End Enum

    ''' <summary>What GetCellDataType answers: 0 empty, 1 text, 2 number.</summary>
    Public Enum 数据类型
        空 = 0
        字符串 = 1
        数字 = 2
        字符型数据 = 字符串
        数值型数据 = 数字
    End Enum

    ''' <summary>
    ''' Text style codes for SetCellTextStyle. SetCellValue treats code 2 (多行显示) as wrapped text and
    ''' raises the row height to fit after writing a value.
    ''' </summary>
    Public Enum 文本风格
        普通 = 0
        遮挡 = 1
        多行显示 = 2
        省略显示1 = 3
        省略显示2 = 4
    End Enum

    Public Enum 显示分页线
        显示 = 1
        不显示 = 0
    End Enum

    Public Enum 分页线
        插入 = 1
        删除 = 0
    End Enum

    Public Enum 线类型
        缺省 = 0
        无线 = 1
        细线 = 2
        中线 = 3
        粗线 = 4
        划线 = 5
        点线 = 6
        点划线 = 7
        点点划线 = 8
        粗划线 = 9
        粗点线 = 10
        粗点划线 = 11
        粗点点划线 = 12
    End Enum
    ''' <summary>
    ''' Flag values passed unchanged to the control's Clear call for the current selection.
    ''' </summary>
    Public Enum 清除形式
        文字 = 1
        公式 = 2
        超级连接 = 4
        格式 = 8
        图表 = 16
        全部 = 32
    End Enum

#End Region


#Region "属性"
    Public Property IsAskSave() As Boolean
        Get
            Return m_bIsAskSave
        End Get
        Set(ByVal bIsAskSave As Boolean)
            m_bIsAskSave = bIsAskSave
        End Set
    End Property

    ''' <summary>
    ''' The setter logs the control in, turns on undo, and saves its current content as the blank
    ''' template. Reassigning it therefore overwrites blank.cll with whatever the new control shows.
    ''' </summary>
    Public Property MyCell() As AxCELL50Lib.AxCell
        Get
            Return m_myCell
        End Get
        Set(ByVal Value As AxCELL50Lib.AxCell)
            m_myCell = Value
            m_myCell.Login("YOUR_CELL_USER", "YOUR_CELL_SERIAL", "YOUR_CELL_KEY")
            m_myCell.EnableUndo(1)
            ' FileSave with a path also writes the paired .xml file. While m_dsSet is still
            ' Nothing, that second step returns False and sets LastError. The return value is not
            ' checked here.
            FileSave(m_strTmpFilePath)

        End Set
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return m_strCurFileName
        End Get
    End Property

    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    Public ReadOnly Property LastError1() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

    Public Property CellParamValue() As Object()
        Get
            Return m_objCellParamValue
        End Get
        Set(ByVal CellParamValue() As Object)
            m_objCellParamValue = CellParamValue
        End Set
    End Property

    Public Property ConfigData() As DataSet
        Get
            Return m_dsConfig
        End Get
        Set(ByVal ConfigData As DataSet)
            m_dsConfig = ConfigData
        End Set
    End Property

    ''' <summary>
    ''' Built on first read from configuration table 0. It stays Nothing when there are no parameter
    ''' rows, or when no configuration is loaded, because SetParamName then returns early or catches
    ''' the failure.
    ''' </summary>
    Public ReadOnly Property CellParamName() As String()
        Get
            If m_strCellParamName Is Nothing Then
                SetParamName()
            End If
            Return m_strCellParamName
        End Get
    End Property

    Public Property PrintMargin() As PrintMargin
        Get

            Return m_pPrintMargin
        End Get
        Set(ByVal pPrintMargin As PrintMargin)
            m_pPrintMargin = pPrintMargin
        End Set
    End Property

    Public Property ReplaceWhenEmpty() As Boolean
        Get
            Return m_bReplaceWhenEmpty
        End Get
        Set(ByVal bReplaceWhenEmpty As Boolean)
            m_bReplaceWhenEmpty = bReplaceWhenEmpty
        End Set
    End Property

#End Region

#Region "配置数据集"
    '行、列前插入一行或者一列，或者删除一行或一列，需要调用该函数更新配置数据集
    Public Function ReSetDs(ByVal Pla As 位置, ByVal Op As 操作方法, ByVal Start As Integer, ByVal count As Integer) As Boolean
        ' Shifts or removes rows of configuration table 2 to match a structural edit already made
        ' on the grid. Row and column edits match mappings on the current sheet only. Sheet edits
        ' match every sheet number and also update table 1. Example: deleting 2 rows starting at
        ' row 5 removes mappings with HH 5 or 6 and moves HH 9 to 7.
        Select Case Pla
            Case 位置.行
                Select Case Op
                    Case 操作方法.插入
                        ' Insert walks Rows directly because it only changes values. The delete
                        ' branches walk the array returned by Select(), because Delete can drop an
                        ' added row from the collection at once, which would break a For Each over
                        ' Rows.
                        For Each dr As DataRow In m_dsSet.Tables(2).Rows
                            ' Insert example: inserting 3 rows at row 4 moves a mapping at HH 4 to
                            ' HH 7, while HH 3 stays.
                            If dr.Item("BYXH") = GetCurSheet() And dr.Item("HH") >= Start Then
                                dr.Item("HH") = dr.Item("HH") + count
                            End If
                        Next
                    Case 操作方法.删除
                        For Each dr As DataRow In m_dsSet.Tables(2).Select()
                            If dr.Item("BYXH") = GetCurSheet() And dr.Item("HH") >= Start Then
                                ' Mappings inside the removed range Start to Start + count - 1 are
                                ' deleted. Mappings after it move back by count.
                                If dr.Item("HH") <= Start + count - 1 Then
                                    dr.Delete()
                                Else
                                    dr.Item("HH") = dr.Item("HH") - count
                                End If
                            End If
                        Next
                End Select
            Case 位置.列
                Select Case Op
                    Case 操作方法.插入
                        For Each dr As DataRow In m_dsSet.Tables(2).Rows
                            ' Same shift as for rows, applied to the column number LH of mappings
                            ' on the current sheet.
                            If dr.Item("BYXH") = GetCurSheet() And dr.Item("LH") >= Start Then
                                dr.Item("LH") = dr.Item("LH") + count
                            End If
                        Next
                    Case 操作方法.删除
                        For Each dr As DataRow In m_dsSet.Tables(2).Select()
                            If dr.Item("BYXH") = GetCurSheet() And dr.Item("LH") >= Start Then
                                If dr.Item("LH") <= Start + count - 1 Then
                                    dr.Delete()
                                Else
                                    dr.Item("LH") = dr.Item("LH") - count
                                End If

                            End If
                        Next
                End Select
            Case 位置.表
                Select Case Op
                    Case 操作方法.插入
                        For Each dr As DataRow In m_dsSet.Tables(2).Rows
                            ' Inserting sheets shifts both the SQL table and the cell table,
                            ' because both use the sheet number BYXH. Example: inserting 2 sheets
                            ' at index 1 moves BYXH 1 to 3 and leaves 0 alone.
                            If dr.Item("BYXH") >= Start Then
                                dr.Item("BYXH") = dr.Item("BYXH") + count
                            End If
                        Next
                        For Each dr As DataRow In m_dsSet.Tables(1).Rows
                            If dr.Item("BYXH") >= Start Then
                                dr.Item("BYXH") = dr.Item("BYXH") + count
                            End If
                        Next
                    Case 操作方法.删除
                        For Each dr As DataRow In m_dsSet.Tables(2).Select()
                            ' Sheets in the removed range lose both their SQL sources and their
                            ' cell mappings. Later sheets move back by count.
                            If dr.Item("BYXH") >= Start Then
                                If dr.Item("BYXH") <= Start + count - 1 Then
                                    dr.Delete()
                                Else
                                    dr.Item("BYXH") = dr.Item("BYXH") - count
                                End If
                            End If
                        Next
                        For Each dr As DataRow In m_dsSet.Tables(1).Select()
                            If dr.Item("BYXH") >= Start Then
                                If dr.Item("BYXH") <= Start + count - 1 Then
                                    dr.Delete()
                                Else
                                    dr.Item("BYXH") = dr.Item("BYXH") - count
                                End If
                            End If
                        Next
                End Select
        End Select
        ' Commits the shifts and deletions. The configuration no longer reports them as pending
        ' changes, so a later save is triggered by the grid's own modified flag.
        m_dsSet.AcceptChanges()
    End Function
#End Region

#Region "文件菜单文件编辑相关操作"

#Region "文件菜单"

    '新建
    Public Function FileNew() As Boolean
        ' A cancelled save prompt returns True without creating anything. Only a failure to reopen
        ' the blank template returns False.
        If Not SaveCurSheet() Then Return True
        If Not FileOpen(m_strTmpFilePath) Then Return False
        ' The placeholder name makes a later FileSave ask for a path. A fresh empty configuration
        ' replaces the one FileOpen loaded for the template.
        m_strCurFileName = "新报表"
        m_dsSet = CreateNewSetXML()
        Return True
    End Function

    '打开
    Public Function FileOpen() As Boolean
        ' A cancel at the save prompt or at the file dialog returns True. Only a failed open
        ' returns False.
        If Not SaveCurSheet() Then Return True
        Dim strFileName As String = UICommon.LocalSel.SelectFile(FileType, FileFilter, "")
        If strFileName <> String.Empty Then
            Return FileOpen(strFileName)
        Else
            Return True
        End If
    End Function

    '打开指定文件
    Public Function FileOpen(ByVal strFileName As String) As Boolean
        ' Prompts to save before the current file is closed. Unlike the parameterless overload, a
        ' cancel here returns False.
        If Not SaveCurSheet() Then Return False

        ' The current file is closed before anything else, so a failed open leaves the control
        ' with no file loaded and m_strCurFileName unchanged.
        CloseFile()

        Dim result As Integer

        Try
            ' A path that does not exist yet is created by copying the blank template, so opening
            ' a new name gives an empty report instead of error -1.
            If Not FileLib.IsFileExists(strFileName, FileLib.路径判断条件.文件存在) Then
                FileLib.CopyFile(m_strTmpFilePath, strFileName, True)
            End If
            result = m_myCell.OpenFile(strFileName, "")

        Catch ex As Exception
            m_strLastError = ex.Message

            m_sLastError.Type = 消息类型.严重错误
            m_sLastError.Message = "打开文件出现异常!"
            m_sLastError.DetailMsg = ex

            Return False
        End Try

        ' Result 1 is success. The paired configuration then comes from ConfigData when a caller
        ' set it. Otherwise OpenSetXML reads the .xml beside the file, creating it when absent; if
        ' that fails, m_dsSet becomes Nothing while the open still reports True.
        If result = 1 Then
            m_strCurFileName = strFileName
            If m_dsConfig Is Nothing Then
                m_dsSet = OpenSetXML(strFileName)
            Else
                m_dsSet = m_dsConfig
            End If

            Return True
        Else

            ' Negative codes from the control are mapped to readable messages. The structured
            ' error carries the same text as its detail.
            Select Case result
                Case Is = -1
                    m_strLastError = "指定文件不存在!"
                Case Is = -2
                    m_strLastError = "文件操作错误!"
                Case Is = -3
                    m_strLastError = "文件格式错误!"
                Case Is = -4
                    m_strLastError = "密码错误!"
                Case Is = -5
                    m_strLastError = "不能打开高版本文件!"
                Case Is = -6
                    m_strLastError = "不能打开特定版本文件!"
                Case Else
                    m_strLastError = "打开文件失败!" & vbCrLf & "未知错误, 错误代码:" & result

            End Select

            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "打开文件出现错误!"
            m_sLastError.DetailMsg = m_strLastError

            Return False
        End If
    End Function

    '删除文件
    Public Function FileDelete(ByVal strFileName As String) As Boolean
        Dim xmlfile As String

        ' The configuration path is made by replacing the .cll text, so C:\r\a.cll pairs with
        ' C:\r\a.xml. Both files are deleted.
        xmlfile = strFileName.Replace(FileExtend, XMLExtend)

        FileLib.DeleteFile(strFileName)

        FileLib.DeleteFile(xmlfile)
    End Function

    Public Function BacthExcel() As Boolean
        Dim result As Integer

        ' Any result above 0 from the batch dialog counts as success. Zero or a negative code
        ' returns False.
        result = m_myCell.BacthExcelDlg()
        If result <= 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    '保存
    Public Function FileSave() As Boolean
        ' Nothing is written when neither the grid nor the configuration reports changes, and that
        ' still counts as success.
        If Not IsModified() Then Return True
        ' The 新报表 placeholder is cleared so an unsaved new report goes through Save As. If that
        ' dialog is cancelled, m_strCurFileName stays empty.
        If m_strCurFileName = "新报表" Then m_strCurFileName = String.Empty

        If m_strCurFileName <> String.Empty Then
            Return FileSave(m_strCurFileName)
        Else
            Return FileSaveAs()
        End If
    End Function

    ''' <summary>
    ''' Same flow as FileSave, except that the view variants write only the grid file and never the
    ''' .xml configuration.
    ''' </summary>
    Public Function FileSaveView() As Boolean
        If Not IsModified() Then Return True
        If m_strCurFileName = "新报表" Then m_strCurFileName = String.Empty

        If m_strCurFileName <> String.Empty Then
            Return FileSaveView(m_strCurFileName)
        Else
            Return FileSaveAsView()
        End If
    End Function

    '保存指定文件
    Public Function FileSave(ByVal strFileName As String) As Boolean
        Dim result As Integer
        ' On code 1 the grid file has been saved and the configuration is then written to the
        ' paired .xml. The method's result is the result of that second step.
        result = m_myCell.SaveFile(strFileName, 0)

        Select Case result
            Case Is = 1
                Return SaveSetXML(strFileName)

            Case Is = 0
                m_strLastError = "文件为只读或不存在!"
                Return False

            Case Is = -1
                m_strLastError = "指定文件不存在!"
                Return False

            Case Else
                m_strLastError = "保存文件失败!" & vbCrLf & "未知错误, 错误代码:" & result
                Return False
        End Select
    End Function

    '保存指定文件
    Public Function FileSaveView(ByVal strFileName As String) As Boolean
        Dim result As Integer
        result = m_myCell.SaveFile(strFileName, 0)

        Select Case result
            Case Is = 1
                Return True

            Case Is = 0
                m_strLastError = "文件为只读或不存在!"
                Return False

            Case Is = -1
                m_strLastError = "指定文件不存在!"
                Return False

            Case Else
                m_strLastError = "保存文件失败!" & vbCrLf & "未知错误, 错误代码:" & result
                Return False
        End Select
    End Function


    '另存为
    Public Function FileSaveAs() As Boolean
        ' The new path becomes the current file name only after both the grid and the
        ' configuration were saved. A cancelled dialog returns False.
        Dim strFileName As String

        strFileName = UICommon.LocalSel.SaveFile(FileType, FileFilter)
        If strFileName <> String.Empty Then
            If FileSave(strFileName) Then
                m_strCurFileName = strFileName
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Public Function FileSaveAsView() As Boolean
        Dim strFileName As String

        strFileName = UICommon.LocalSel.SaveFile(FileType, FileFilter)
        If strFileName <> String.Empty Then
            If FileSaveView(strFileName) Then
                m_strCurFileName = strFileName
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    '表页另存为
    Public Function FileSheetSaveAs() As Boolean
        ' A cancelled dialog returns True here, unlike FileSaveAs, which returns False.
        Dim strFileName As String

        strFileName = UICommon.LocalSel.SaveFile(FileType, FileFilter)
        If strFileName <> String.Empty Then
            Return FileSheetSaveAs(strFileName)
        Else
            Return True
        End If
    End Function

    '表页另存为
    Public Function FileSheetSaveAs(ByVal strFileName As String) As Boolean
        Dim result As Integer
        ' Writes only the current sheet to a separate file. No configuration file is written with
        ' it.
        result = MyCell.SaveSheet(GetCurSheet, strFileName)
        Select Case result
            Case Is = 1
                Return True

            Case Is = 0
                m_strLastError = "文件名为空!"
                Return False

            Case Is = -1
                m_strLastError = "指定文件不存在!"
                Return False

            Case Else
                m_strLastError = "表页文件保存失败!" & vbCrLf & "未知错误, 错误代码:" & result
                Return False
        End Select
    End Function

#End Region

#Region "文件导入导出"

#Region "导入相关"

    '导入CSV文件
    Private Function ImportCSV() As Integer
        ' Import and export helpers return 1 for success and 0 for cancel or failure, which
        ' matches the test in FileExpFile and FileImpFile.
        Dim strFileName As String = UICommon.LocalSel.SelectFile("CSV文件", "*.csv", "")
        If strFileName.Trim <> String.Empty Then
            Return ImportCSV(strFileName)
        Else
            Return 0
        End If
    End Function

    '导入指定CSV文件
    Private Function ImportCSV(ByVal strFileName As String) As Integer
        ' CSV content goes into the current sheet.
        Dim CurSheet As Integer = GetCurSheet()
        If MyCell.ImportCSVFile(strFileName, CurSheet) Then
            Return 1
        Else
            Return 0
        End If
    End Function

#End Region

#Region "导出相关"

    '导出CSV文件
    Private Function ExportCSV() As Integer
        Dim strFileName As String = UICommon.LocalSel.SaveFile("CSV文件", "*.csv")
        If strFileName.Trim <> String.Empty Then
            Return ExportCSV(strFileName)
        Else
            Return 0
        End If
    End Function

    '导出指定CSV文件
    Private Function ExportCSV(ByVal strFileName As String) As Integer
        Dim CurSheet As Integer = GetCurSheet()
        If MyCell.ExportCSVFile(strFileName, CurSheet) Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Private Function ExportPDF() As Integer
        Dim strFileName As String = UICommon.LocalSel.SaveFile("PDF文件", "*.pdf")
        If strFileName.Trim <> String.Empty Then
            Return ExportPDF(strFileName)
        Else
            Return 0
        End If
    End Function

    Private Function ExportPDF(ByVal strFileName As String) As Integer
        Dim pages As Integer
        Dim CurSheet As Integer = GetCurSheet()
        ' The page count is read first, so the PDF covers page 0 up to the sheet's full page
        ' count.
        pages = MyCell.PrintGetPages(CurSheet)
        If MyCell.ExportPdfFile(strFileName, CurSheet, 0, pages) Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Private Function ExportHTML() As Integer
        Dim strFileName As String = UICommon.LocalSel.SaveFile("HTML文件", "*.html")
        If strFileName.Trim <> String.Empty Then
            Return ExportHTML(strFileName)
        Else
            Return 0
        End If
    End Function

    Private Function ExportHTML(ByVal strFileName As String) As Integer
        If MyCell.ExportHtmlFile(strFileName) Then
            Return 1
        Else
            Return 0
        End If
    End Function

#End Region

#End Region

    '导出表页文件
    Public Function FileExpFile(ByVal iFileType As 文件类型) As Boolean
        Dim result As Integer
        ' The dialog-based formats return the control's own code. Only 1 counts as success, so any
        ' other code, including a cancel, gives False.
        Select Case iFileType
            Case 文件类型.文本文件
                result = m_myCell.ExportTextDlg()
            Case 文件类型.Excel文件
                result = m_myCell.ExportExcelDlg()
            Case 文件类型.CSV文件
                result = ExportCSV()
            Case 文件类型.PDF文件
                result = ExportPDF()
            Case 文件类型.Html文件
                result = ExportHTML()
        End Select

        If result = 1 Then         '0为失败
            Return True
        Else
            Return False
        End If
    End Function

    '导入表页文件
    Public Function FileImpFile(ByVal iFileType As 文件类型) As Boolean
        Dim result As Integer
        ' There are no PDF or HTML branches, so result keeps its default 0 and those types return
        ' False.
        Select Case iFileType
            Case 文件类型.文本文件
                result = m_myCell.ImportTextDlg()
            Case 文件类型.Excel文件
                result = m_myCell.ImportExcelDlg()
            Case 文件类型.CSV文件
                result = ImportCSV()
        End Select

        If result = 1 Then         '0为失败
            Return True
        Else
            Return False
        End If
    End Function

#Region "打印相关"

    '打印设置
    Public Sub FilePrintPageSet()
        MyCell.PrintPageSetup()
    End Sub

    '打印预览
    Public Sub FilePrintPreview()
        ' Preview and print go through PrintPreview and PrintSheet, so SetPrinter can choose a
        ' custom paper form and apply margins first.
        PrintPreview(1, GetCurSheet)
    End Sub

    '打印表页
    Public Sub FilePrintPage()
        PrintSheet(1, GetCurSheet())
    End Sub

    '打印
    Public Sub FilePrint()
        '可以指定打印范围, 参数为免除设置打印范围提示开关
        MyCell.PrintSetPrintRange(0, 0)

        PrintSheet(0, 0)
    End Sub

    '不提示打印表页
    Public Sub FilePrintPageWithoutAsk()
        PrintSheet(0, GetCurSheet())
    End Sub

    '打印选择的内容(仅仅是行列)
    Public Sub FilePrintSelect()
        ' Hides every row, then marks only the selected cells as printable before showing the
        ' preview.
        SetPrintSelectCell()
        PrintPreview(1, GetCurSheet)
    End Sub

    ''' <summary>
    ''' Paper codes 1 to 68 count as standard. Anything outside, such as 0 or 256, is treated as
    ''' custom and needs a matching form on the printer.
    ''' </summary>
    Private Function IsCustomPaper() As Boolean
        Dim lngPaper As Integer
        lngPaper = MyCell.PrintGetPaper

        Return lngPaper > 68 OrElse lngPaper < 1
    End Function

    ''' <summary>
    ''' For custom paper, searches the default printer's custom sizes for one matching the sheet's
    ''' paper and selects it by RawKind. Margins are applied afterwards in every case. False means
    ''' no match was found, and m_strLastError gives the size.
    ''' </summary>
    Private Function SetPrinter() As Boolean
        If IsCustomPaper() Then
            Dim iSheet As Integer = GetCurSheet()
            Dim width As Integer = MyCell.PrintGetPaperWidth(iSheet)
            Dim height As Integer = MyCell.PrintGetPaperHeight(iSheet)
            Dim iOrientation As Integer = MyCell.PrintGetOrient()
            'CELL中是横向时宽0.1mm,高0.1mm,PageSetting中根据纸张方向记录的是纸张的"短边"和"长边"
            If iOrientation = 1 Then
                ' Example: a landscape sheet of 2970 by 2100 is compared as width 2100 and height
                ' 2970.
                Dim itmp As Integer = width
                width = height
                height = itmp
            End If

            ' A fresh PageSettings reads the default printer. Its name is then passed to the
            ' control, so the control prints to the same printer whose paper list was searched.
            Dim psets As New Printing.PageSettings()
            Dim settings As Printing.PrinterSettings = psets.PrinterSettings.DefaultPageSettings.PrinterSettings

            Dim actualprintname As String = settings.PrinterName
            Dim kind As Integer = -1
            For Each item As Printing.PaperSize In settings.PaperSizes
                'item.RawKind Windows中此设置参数可做为DEVMODE的dmPaperSize字段设置. 
                If item.Kind = Printing.PaperKind.Custom Then
                    ' Sizes match when they are within 1 mm of each other. See IsPageSizeEqual.
                    If IsPageSizeEqual(item.Width, width) AndAlso IsPageSizeEqual(item.Height, height) Then
                        kind = item.RawKind
                        Exit For
                    End If
                End If
            Next
            ' With no matching custom form, the method returns before the control's printer or
            ' paper is changed.
            If kind = -1 Then
                m_strLastError = [String].Format("未找到自定义纸型对应的打印机纸型,自定义纸型为{0}×{1}.", width, height)
                Return False
            End If
            MyCell.SetPrinter(actualprintname)
            MyCell.PrintSetPaper(kind)

        End If

        If Not m_pPrintMargin Is Nothing Then
            Dim lLeft, lRight, lTop, lBottom As Integer
            ' Negative margins are clamped to 0. The control takes them in the order top, left,
            ' bottom, right.
            lLeft = IIf(m_pPrintMargin.Left >= 0, m_pPrintMargin.Left, 0)
            lRight = IIf(m_pPrintMargin.Right >= 0, m_pPrintMargin.Right, 0)
            lTop = IIf(m_pPrintMargin.Top >= 0, m_pPrintMargin.Top, 0)
            lBottom = IIf(m_pPrintMargin.Bottom >= 0, m_pPrintMargin.Bottom, 0)
            MyCell.PrintSetMargin(lTop, lLeft, lBottom, lRight)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Compares a printer size in hundredths of an inch with a control size in tenths of a
    ''' millimetre, allowing 1 mm either way. Example: 827 hundredths is 210.06 mm and 2100 tenths
    ''' is 210 mm. That lies within 209 to 211, so the two match.
    ''' </summary>
    Private Function IsPageSizeEqual(ByVal iInc As Integer, ByVal iMM As Integer) As Boolean
        Dim dInch As Double = iInc * 25.4 / 100.0
        Dim dMM1 As Double = iMM / 10 + 1
        Dim dMM2 As Double = iMM / 10 - 1
        Return dInch >= dMM2 AndAlso dInch <= dMM1
    End Function

    '打印表页
    Public Overridable Sub PrintSheet(ByVal withdlg As Integer, ByVal valuesheet As Integer)
        ' A failed paper lookup shows the message and skips printing entirely.
        If Not SetPrinter() Then
            ShowMsg(m_strLastError)
            Return
        End If
        MyCell.PrintSheet(withdlg, valuesheet)
    End Sub

    '打印预览
    Public Overridable Sub PrintPreview(ByVal pageset As Integer, ByVal valuesheet As Integer)
        If Not SetPrinter() Then
            ShowMsg(m_strLastError)
            Return
        End If
        MyCell.PrintPreview(pageset, valuesheet)

    End Sub

    '设置打印区域为选中区域的行列
    Private Sub SetPrintSelectCell()
        Dim leftcol As Integer = 0
        Dim toprow As Integer = 0
        Dim rightcol As Integer = 0
        Dim bottomrow As Integer = 0
        MyCell.GetSelectRange(leftcol, toprow, rightcol, bottomrow)

        Dim sheetnum As Integer    '表页号
        sheetnum = GetCurSheet()

        MyCell.SetRowHidden(1, MyCell.GetRows(sheetnum))
        For row As Integer = toprow To bottomrow
            For col As Integer = leftcol To rightcol
                MyCell.SetCellPrintHide(col, row, sheetnum, 0)
            Next
        Next

    End Sub

#End Region

#Region "数据源(表页SQL)配置相关"
    Public Function FileClose() As Boolean
        If SaveCurSheet() Then
            CloseFile()

            m_strCellParamName = Nothing

            Return True
        Else
            Return False
        End If
    End Function

    Private Sub CloseFile()
        m_myCell.closefile()

        FileLib.DeleteFile(m_strFillDataFileName)
    End Sub

#End Region

#Region "编辑菜单相关"
    '撤消
    Public Sub EditUnDo()
        MyCell.Undo()
    End Sub

    '重做
    Public Sub EditRedo()
        MyCell.Redo()
    End Sub

    '剪切
    Public Sub EditCut()
        Dim col As Integer
        Dim row As Integer
        Dim firstcol As Integer
        Dim firstrow As Integer
        ' GetSelectRange fills first column, first row, last column and last row by reference, in
        ' that order.
        MyCell.GetSelectRange(firstcol, firstrow, col, row)
        MyCell.CutRange(firstcol, firstrow, col, row)
    End Sub

    '复制
    Public Sub EditCopy()
        Dim col As Integer
        Dim row As Integer
        Dim firstcol As Integer
        Dim firstrow As Integer
        MyCell.GetSelectRange(firstcol, firstrow, col, row)
        MyCell.CopyRange(firstcol, firstrow, col, row)
    End Sub

    '粘贴
    Public Sub EditPaste()
        ' Pastes at the current cell with every option argument set to 0, unlike EditSelPaste,
        ' which takes the paste type and two flags from its dialog.
        MyCell.Paste(MyCell.GetCurrentCol, MyCell.GetCurrentRow, 0, 0, 0)
    End Sub

    '选择性粘贴
    Public Sub EditSelPaste()
        Dim ofrm As New frm选择性粘贴
        If ofrm.ShowDialog() = DialogResult.OK Then
            ' CInt(True) is -1 in Visual Basic, so a checked box passes -1 and an unchecked one
            ' passes 0.
            MyCell.Paste(GetCurCol, GetCurRow, ofrm.PasteType, CInt(ofrm.ChkboxEqual.Checked), CInt(ofrm.ChkBoxignoreNull.Checked))
        End If
    End Sub

    '查找
    Public Sub EditFind()
        ' The find dialog starts with the current cell's text.
        MyCell.FindDialogEx(1, GetCurSelString)
    End Sub

    Public Sub EditFind(ByVal curStr As String)
        MyCell.FindDialogEx(1, curStr)
    End Sub

    '查找替换
    Public Sub EditReplace()
        MyCell.ReplaceDialog(GetCurSelString, "")
    End Sub

    Public Sub EditGoto()
        Dim frm As New frm定位
        ' The dialog shows sheet numbers starting at 1, while the control's start at 0, so the
        ' current sheet is shown plus one.
        frm.TxtUnit.Text = MyCell.CellToLabel(GetCurCol, GetCurRow)
        frm.TxtSheet.Text = GetCurSheet() + 1
        frm.SheetCount = MyCell.GetTotalSheets()
        If frm.ShowDialog() = DialogResult.OK Then
            MyCell.GoTo(frm.TxtUnit.Text, Val(frm.TxtSheet.Text))
        End If
    End Sub

    '清除
    Public Sub EditClear(ByVal ClearMode As 清除形式)
        MyCell.Clear(ClearMode)
    End Sub

    '全选
    Public Function EditSelAll() As Boolean
        ' Works as a toggle. When the whole grid range is already selected, it clears the
        ' selection and returns False. Otherwise it selects from 1,1 to GetCols and GetRows and
        ' returns True.
        With MyCell
            If IsGridSelAll() Then
                .ClearSelection()
                .Invalidate()
                .Refresh()
                Return False
            Else
                .SelectRange(1, 1, GetCols, GetRows)
                .Invalidate()
                .Refresh()
                Return True
            End If
        End With
    End Function
#End Region

#Region "格式菜单相关"

    '单元格格式设置
    Public Sub ForamtCellProperty()
        m_myCell.CellPropertyDlg()
    End Sub

    '插入超级连接
    Public Sub Hyperlink()
        m_myCell.HyperlinkDlg()
    End Sub

    '行高、列宽及表页大小设置
    Public Sub FormatSheetSize(ByVal obj As 对象)
        Select Case obj
            Case 对象.行
                FormatRow()
            Case 对象.列
                FormatCol()
            Case 对象.表页
                FormatSheet()
        End Select
    End Sub

    '行高设置
    Private Sub FormatRow()
        Dim sCol, hCol, iSheet As Integer
        Dim rowHeight, sRow, hRow As Long
        With New frm行列大小
            .Text = "行高"
            .LabelHeight.Text = "行高"

            ' The mode 0 height divided by 10 is shown at first. The mode 1 height is also handed
            ' to the form in m_sizemm.
            .m_sizepx = m_myCell.GetRowHeight(0, GetCurRow, GetCurSheet()) / 10
            .m_sizemm = m_myCell.GetRowHeight(1, GetCurRow, GetCurSheet())
            .TxtHeight.Text = .m_sizepx
            .ComDW.SelectedIndex = 0
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                rowHeight = Val(.TxtHeight.Text)
                ' For the second unit the typed value is multiplied by 10, and SelectedIndex Xor 1
                ' flips 0 to 1 and 1 to 0 for the mode argument. Example: index 0 with 25 typed
                ' gives SetRowHeight(1, 25). Index 1 with 25 typed gives SetRowHeight(0, 250).
                If .ComDW.SelectedIndex = 1 Then
                    rowHeight = rowHeight * 10
                End If
                m_myCell.GetSelectRange(sCol, sRow, hCol, hRow)
                iSheet = GetCurSheet()
                ' The height is applied to every row of the selection, not only the current row.
                For lRow As Long = sRow To hRow
                    m_myCell.SetRowHeight(.ComDW.SelectedIndex Xor 1, CInt(rowHeight), lRow, iSheet)
                Next
            End If

            .Dispose()
        End With
    End Sub

    '列宽设置
    Private Sub FormatCol()
        Dim sCol, hCol, iSheet As Integer
        Dim colWidth, sRow, hRow As Long
        With New frm行列大小
            .Text = "列宽"
            .LabelHeight.Text = "列宽"

            .m_sizepx = m_myCell.GetColWidth(0, GetCurCol, GetCurSheet()) / 10
            .m_sizemm = m_myCell.GetColWidth(1, GetCurCol, GetCurSheet())
            .TxtHeight.Text = .m_sizepx
            .ComDW.SelectedIndex = 0

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                colWidth = Val(.TxtHeight.Text)
                If .ComDW.SelectedIndex = 1 Then
                    colWidth = colWidth * 10
                End If
                m_myCell.GetSelectRange(sCol, sRow, hCol, hRow)
                iSheet = GetCurSheet()
                For lCol As Long = sCol To hCol
                    m_myCell.SetColWidth(.ComDW.SelectedIndex Xor 1, CInt(colWidth), lCol, iSheet)
                Next
            End If

            .Dispose()
        End With
    End Sub

    '表页大小
    Private Sub FormatSheet()
        With New frm页表大小
            .Text = "设置页表大小"
            Dim iSheet As Integer = GetCurSheet()
            ' The form shows the control's row and column counts minus one, the same offset
            ' GetRows and GetCols use, and one is added back when applying. Example: the control
            ' reports 21 rows, the form shows 20, and entering 30 sets 31.
            .txtRow.Text = m_myCell.GetRows(iSheet) - 1
            .txtCol.Text = m_myCell.GetCols(iSheet) - 1
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                m_myCell.SetRows(CInt(.txtRow.Text) + 1, iSheet)
                m_myCell.SetCols(CInt(.txtCol.Text) + 1, iSheet)
            End If
            .Dispose()
        End With
    End Sub

#End Region

#Region "行列表页相关操作"

    '行列表页相关操作(包括插入、删除、追加等)
    Public Sub SheetOperator(ByVal op As 操作, ByVal obj As 对象)
        ' count is the height or width of the selection. Insert and delete at the selection start
        ' are followed by ReSetDs, so the mappings move with the cells. Append, hide and unhide
        ' leave the configuration alone.
        Dim sRow, sCol, hRow, hCol As Integer
        Dim count, iSheet As Integer
        m_myCell.GetSelectRange(sCol, sRow, hCol, hRow)
        iSheet = GetCurSheet()

        Select Case obj
            Case 对象.行
                ' Example: with rows 3 to 5 selected, count is 3. Three rows go in before row 3,
                ' and mappings at row 3 or below move down by 3.
                count = hRow - sRow + 1

                Select Case op
                    Case 操作.插入
                        m_myCell.InsertRow(sRow, count, iSheet)
                        ReSetDs(位置.行, 操作方法.插入, sRow, count)
                    Case 操作.删除
                        m_myCell.DeleteRow(sRow, count, iSheet)
                        ReSetDs(位置.行, 操作方法.删除, sRow, count)
                    Case 操作.追加
                        ' Appended rows go after GetRows, the row count as this class counts it.
                        m_myCell.InsertRow(GetRows() + 1, count, iSheet)
                    Case 操作.隐藏
                        m_myCell.SetRowHidden(sRow, hRow)
                    Case 操作.取消隐藏
                        m_myCell.SetRowUnhidden(sRow, hRow)
                End Select

            Case 对象.列
                count = hCol - sCol + 1
                Select Case op
                    Case 操作.插入
                        m_myCell.InsertCol(sCol, count, iSheet)
                        ReSetDs(位置.列, 操作方法.插入, sCol, count)
                    Case 操作.删除
                        m_myCell.DeleteCol(sCol, count, iSheet)
                        ReSetDs(位置.列, 操作方法.删除, sCol, count)
                    Case 操作.追加
                        m_myCell.InsertCol(GetCols() + 1, count, iSheet)
                    Case 操作.隐藏
                        m_myCell.SetColHidden(sCol, hCol)
                    Case 操作.取消隐藏
                        m_myCell.SetColUnhidden(sCol, hCol)

                End Select
            Case 对象.表页
                Select Case op
                    Case 操作.插入
                        ' The insert and delete dialogs update the configuration themselves.
                        ' Appending adds sheets after the last one, so no configured sheet number
                        ' changes.
                        InsertSheet()
                    Case 操作.追加
                        AppendSheet()
                    Case 操作.删除
                        DeleteSheet()
                End Select
        End Select
    End Sub

#Region "表页操作相关(插入、删除、追加、隐藏、取消隐藏)"
    '插入表页
    Private Sub InsertSheet()
        Dim iSheet As Integer
        With New frm插入表页
            .Text = "插入表页"
            .Label1.Text = "插入表页数目"
            ' The sheet number is captured before the dialog, so the configuration is shifted from
            ' the sheet that was current when the insert started.
            iSheet = GetCurSheet()
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Three sources are offered: blank sheets, copies of the current sheet, or sheets
                ' taken from a file.
                If .RadClean.Checked Then
                    m_myCell.InsertSheet(GetCurSheet(), Val(.Txtsheet.Text))
                ElseIf .RadCur.Checked Then
                    Dim currentSheetNo As Integer = GetCurSheet()
                    m_myCell.InsertSheet(currentSheetNo, Val(.Txtsheet.Text))
                    ' After N sheets are inserted at the current position, the original sheet sits
                    ' at currentSheetNo + N, and that index is the copy source for each new sheet.
                    For i As Integer = 0 To Val(.Txtsheet.Text) - 1

                        m_myCell.CopySheet(GetCurSheet() + i, CInt(currentSheetNo + Val(.Txtsheet.Text)))
                    Next

                ElseIf .RadFile.Checked Then
                    '这种情况会覆盖当前页表的属性,应该将设置页表大小与此前的一致
                    m_myCell.AppendSheetFromFile(.TxtAdd.Text.Trim(), 0, Val(.Txtsheet.Text))
                End If
                ' ReSetDs runs for all three sources with the typed count. Val turns a non-numeric
                ' entry into 0, which shifts nothing.
                ReSetDs(位置.表, 操作方法.插入, iSheet, Val(.Txtsheet.Text))
            End If
            .Dispose()
        End With

    End Sub

    '删除表页
    Private Sub DeleteSheet()
        With New frm删除页表
            ' The dialog uses sheet numbers starting at 1. Both the control and ReSetDs get the
            ' 0-based start and the inclusive count. Example: entering 2 to 4 deletes 3 sheets
            ' starting at index 1.
            .TxtStart.Text = GetCurSheet() + 1
            .TxtEnd.Text = .TxtStart.Text
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' A range that starts below 1 or ends past the last sheet is ignored without a
                ' message.
                If Val(.TxtStart.Text) > 0 And Val(.TxtEnd.Text) <= MyCell.GetTotalSheets() Then
                    MyCell.DeleteSheet(Val(.TxtStart.Text) - 1, Val(.TxtEnd.Text) - Val(.TxtStart.Text) + 1)
                    ReSetDs(位置.表, 操作方法.删除, Val(.TxtStart.Text) - 1, Val(.TxtEnd.Text) - Val(.TxtStart.Text) + 1)
                End If
            End If
            .Dispose()
        End With
    End Sub

    '追加表页
    Private Sub AppendSheet()
        With New frm插入表页
            .Text = "追加表页"
            .Label1.Text = "追加表页数目"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                If .RadClean.Checked Then
                    ' Appended sheets start at index GetTotalSheets, after every existing sheet,
                    ' so the configuration needs no shift.
                    m_myCell.InsertSheet(MyCell.GetTotalSheets(), Val(.Txtsheet.Text))
                ElseIf .RadCur.Checked Then
                    Dim iCurSheet As Integer = GetCurSheet
                    Dim iFirstNewSheet As Integer = MyCell.GetTotalSheets()
                    m_myCell.InsertSheet(iFirstNewSheet, Val(.Txtsheet.Text))
                    For i As Integer = 0 To Val(.Txtsheet.Text) - 1
                        m_myCell.CopySheet(iFirstNewSheet + i, iCurSheet)
                    Next
                ElseIf .RadFile.Checked Then
                    m_myCell.AppendSheetFromFile(.TxtAdd.Text.Trim(), 0, Val(.Txtsheet.Text))
                End If
            End If
            .Dispose()
        End With

    End Sub

#End Region

#End Region

#Region "格式菜单中行列表页相关操作"

    '绘画网格线
    Public Sub FormatDrawline()
        m_myCell.DrawLineDlg()
    End Sub

    '格式化图片
    Public Sub FormatPicture(ByVal op As 操作)
        Select Case op
            Case 操作.插入
                m_myCell.SetCellImageDlg()
            Case 操作.删除
                ' Deletes the image whose index the control reports for the current cell.
                m_myCell.DeleteImage(GetCurImgIndex())
        End Select
    End Sub

    '合并单元格
    Public Sub FormatMerge(ByVal bMerge As Boolean)
        Dim sRow, sCol, lRow, lCol As Integer
        m_myCell.GetSelectRange(sCol, sRow, lCol, lRow)

        If bMerge Then
            m_myCell.MergeCells(sCol, sRow, lCol, lRow)
        Else
            m_myCell.UnmergeCells(sCol, sRow, lCol, lRow)
        End If
    End Sub

    '最佳行列大小
    Public Sub FormatBestSize(ByVal obj As 对象)
        Dim sRow, sCol, lRow, lCol, iSheet As Integer
        Dim col, row As Integer
        m_myCell.GetSelectRange(sCol, sRow, lCol, lRow)
        iSheet = GetCurSheet()
        Select Case obj
            Case 对象.列
                ' For each selected column or row, the best size is measured and applied with mode
                ' 0. The control is invalidated afterwards so the new sizes are redrawn.
                For col = sCol To lCol
                    m_myCell.SetColWidth(0, m_myCell.GetColBestWidth(col), col, iSheet)
                Next
            Case 对象.行
                For row = sRow To lRow
                    m_myCell.SetRowHeight(0, m_myCell.GetRowBestHeight(row), row, iSheet)
                Next
        End Select
        m_myCell.Invalidate()
    End Sub

    '单元格数据属性
    Public Function FormatCellData() As Boolean
        ' Requires a loaded configuration. The dialog receives the live m_dsSet object itself, not
        ' a copy, together with the current sheet, row and column.
        If Not CheckDataSource() Then Return False

        Dim ofrm As New frm单元格数据属性
        With ofrm
            .Sheet = GetCurSheet()
            .Row = GetCurRow()
            .Col = GetCurCol()
            .DataSource = m_dsSet
        End With
        ofrm.ShowDialog()
        ofrm.Dispose()

        Return True
    End Function


#End Region

#Region "工具栏相关"

#Region "标准工具栏"

    '设置显示比例
    Public Function SetScreen(ByVal Zoom As Long) As Boolean
        Try
            ' Zoom is a percentage, so 150 becomes a scale of 1.5. Any exception from the control
            ' becomes False.
            m_myCell.SetScreenScale(GetCurSheet(), Zoom / 100)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "格式工具栏"

    '字体设置
    Public Sub CellFont(ByVal font As String)
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Dim index As Integer
        m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
        ' The font name is looked up once in the control's font table, and the resulting index is
        ' applied to each selected cell.
        index = m_myCell.FindFontIndex(font, 1)
        For iCol1 As Integer = iCol To lCol
            For iRow1 As Integer = iRow To lRow
                m_myCell.SetCellFont(iCol1, iRow1, GetCurSheet(), index)
            Next
        Next
    End Sub

    '字体大小设置
    Public Function CellFontSize(ByVal Size As String) As Boolean
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Try
            If Not m_myCell Is Nothing Then
                m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
                Dim iSheet As Integer = GetCurSheet()
                Dim iSize As Integer
                ' Val reads only the leading number, so a size text of "12" gives 12 and a
                ' non-numeric text gives 0.
                iSize = Val(Size)
                For iColT As Integer = iCol To lCol
                    For iRowT As Integer = iRow To lRow
                        m_myCell.SetCellFontSize(iColT, iRowT, iSheet, iSize)
                    Next
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '获取字体大小
    Public Function GetFontSize(ByVal col As Integer, ByVal row As Integer) As Integer
        Return m_myCell.GetCellFontSize(col, row, GetCurSheet())
    End Function

    '获取字体
    Public Function GetFontName(ByVal col As Integer, ByVal row As Integer) As String
        ' The cell stores a font index, and the name is looked up from that index.
        Return m_myCell.GetFontName(m_myCell.GetCellFont(col, row, GetCurSheet()))
    End Function

    '字体样式设置
    Public Function SetFontSize(ByVal size As 字体样式, ByVal push As Boolean) As Boolean
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Try
            m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
            For iCol1 As Integer = iCol To lCol
                For iRow1 As Integer = iRow To lRow
                    ' Styles are stored as a sum of bit values, so switching one on adds its value
                    ' and switching it off subtracts it. GetFontStyle is checked first, so a style
                    ' already on is not added again. Example: italic (4) plus bold pushed on gives
                    ' 6.
                    If push Then
                        If Not GetFontStyle(size, iCol1, iRow1) Then
                            m_myCell.SetCellFontStyle(iCol1, iRow1, GetCurSheet(), m_myCell.GetCellFontStyle(iCol1, iRow1, GetCurSheet()) + size)
                        End If
                    Else
                        If GetFontStyle(size, iCol1, iRow1) Then
                            m_myCell.SetCellFontStyle(iCol1, iRow1, GetCurSheet(), m_myCell.GetCellFontStyle(iCol1, iRow1, GetCurSheet()) - size)
                        End If
                    End If
                Next
            Next
            Return True
        Catch ex As Exception
            m_strLastError = ex.ToString
            Return False
        End Try

    End Function

    '获取字体状态(普通、粗体、斜体)
    Public Function GetFontStyle(ByVal size As 字体样式, ByVal Col As Integer, ByVal Row As Integer) As Boolean
        Try
            ' Each test isolates one bit of the combined style with Mod. Example: style 22 (2 + 4
            ' + 16) gives 22 Mod 4 = 2 for bold, 22 Mod 8 = 6, which is at least 4, for italic, 22
            ' Mod 16 = 6, below 8, for no underline, and 22 ≥ 16 for strikethrough. 普通 is true
            ' only for style 0.
            Select Case size
                Case 字体样式.普通
                    If m_myCell.GetCellFontStyle(Col, Row, GetCurSheet()) = 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 字体样式.粗体
                    If m_myCell.GetCellFontStyle(Col, Row, GetCurSheet()) Mod 4 = 2 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 字体样式.斜体
                    If m_myCell.GetCellFontStyle(Col, Row, GetCurSheet()) Mod 8 >= 4 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 字体样式.下划线
                    If m_myCell.GetCellFontStyle(Col, Row, GetCurSheet()) Mod 16 >= 8 Then
                        Return True
                    Else
                        Return False
                    End If
                Case 字体样式.删除线
                    ' Strikethrough is the highest bit, so a plain comparison with 16 is enough.
                    If m_myCell.GetCellFontStyle(Col, Row, GetCurSheet()) >= 16 Then
                        Return True
                    Else
                        Return False
                    End If

            End Select
        Catch ex As Exception
            m_strLastError = ex.ToString
            Return False
        End Try
    End Function

    '背景颜色设置
    Public Function SetBackColor() As Boolean
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Dim dlg As ColorDialog
        Try
            dlg = New ColorDialog
            If dlg.ShowDialog() = DialogResult.OK Then
                m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
                ' RGB builds the OLE colour value the control expects. The colour is looked up in
                ' the control's colour table, and cells are changed only when the lookup gives an
                ' index above -1.
                If m_myCell.FindColorIndex(RGB(dlg.Color.R, dlg.Color.G, dlg.Color.B), 1) > -1 Then

                    For iCol1 As Integer = iCol To lCol
                        For iRow1 As Integer = iRow To lRow

                            m_myCell.SetCellBackColor(iCol1, iRow1, GetCurSheet(), m_myCell.FindColorIndex(RGB(dlg.Color.R, dlg.Color.G, dlg.Color.B), 1))

                        Next
                    Next

                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '设置字体颜色
    Public Function SetTxtColor() As Boolean
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Dim Dlg As ColorDialog
        Try
            Dlg = New ColorDialog
            m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)

            ' The dialog starts with the existing text colour only for a single cell, or when
            ' GetMergeRange on the first cell returns 1.
            Dim isone As Boolean = False
            If iCol = lCol AndAlso iRow = lRow Then
                isone = True
            Else
                Dim mFirstCol, mFirstRow, mLastCol, mLastRow As Integer
                Dim iret As Integer = m_myCell.GetMergeRange(iCol, iRow, mFirstCol, mFirstRow, mLastCol, mLastRow)
                If iret = 1 Then isone = True
            End If

            ' FromOle turns the control's stored colour value back into a .NET Color.
            If isone Then Dlg.Color = ColorTranslator.FromOle(m_myCell.GetCellTextColor(iCol, iRow, GetCurSheet()))
            If Dlg.ShowDialog() = DialogResult.OK Then
                If m_myCell.FindColorIndex(RGB(Dlg.Color.R, Dlg.Color.G, Dlg.Color.B), 1) > -1 Then
                    For iCol1 As Integer = iCol To lCol
                        For iRow1 As Integer = iRow To lRow
                            m_myCell.SetCellTextColor(iCol1, iRow1, GetCurSheet(), m_myCell.FindColorIndex(RGB(Dlg.Color.R, Dlg.Color.G, Dlg.Color.B), 1))
                        Next
                    Next
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '文本风格
    Public Function SetTextStyle(ByVal Style As 文本风格) As Boolean
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Try
            m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
            For iCol2 As Integer = iCol To lCol
                For iRow2 As Integer = iRow To lRow
                    m_myCell.SetCellTextStyle(iCol2, iRow2, GetCurSheet, Style)
                Next
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '获取文本风格
    Public Function GetTextStyle(ByVal col As Integer, ByVal row As Integer) As 文本风格
        Return CType(m_myCell.GetCellTextStyle(col, row, GetCurSheet()), 文本风格)
    End Function

    Public Function SetAlign(ByVal Align As 对齐方式) As Boolean
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        Try
            m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
            For iCol2 As Integer = iCol To lCol
                For iRow2 As Integer = iRow To lRow
                    m_myCell.SetCellAlign(iCol2, iRow2, GetCurSheet, Align)
                Next
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps the horizontal part, the alignment Mod 8. Example: a stored 34 (2 + 32) gives 2, right
    ''' aligned.
    ''' </summary>
    Public Function GetAlignW() As 对齐方式
        Dim intTmp As Integer = m_myCell.GetCellAlign(GetCurCol(), GetCurRow(), GetCurSheet)
        Return CType(intTmp Mod 8, 对齐方式)
    End Function

    Public Function GetAlignW(ByVal NewCol As Integer, ByVal NewRow As Integer) As 对齐方式
        Dim intTmp As Integer = m_myCell.GetCellAlign(NewCol, NewRow, GetCurSheet)
        Return CType(intTmp Mod 8, 对齐方式)
    End Function


    ''' <summary>
    ''' Keeps the vertical part by removing the horizontal remainder. Example: 34 - 2 = 32,
    ''' vertically centred.
    ''' </summary>
    Public Function GetAlignH() As 对齐方式
        Dim intTmp As Integer = m_myCell.GetCellAlign(GetCurCol(), GetCurRow(), GetCurSheet)
        Return CType(intTmp - intTmp Mod 8, 对齐方式)
    End Function

    Public Function GetAlignH(ByVal NewCol As Integer, ByVal NewRow As Integer) As 对齐方式
        Dim intTmp As Integer = m_myCell.GetCellAlign(NewCol, NewRow, GetCurSheet)
        Return CType(intTmp - intTmp Mod 8, 对齐方式)
    End Function
#End Region

#Region "数据工具栏"
    Public Sub FormulaInput()
        m_myCell.FormulaWizard(GetCurCol, GetCurRow)
    End Sub
#End Region

#Region "表页工具栏"

    Public Sub SheetReName()
        With New Frm设置页签
            .TxtSheetLb.Text = m_myCell.GetSheetLabel(GetCurSheet())
            If .ShowDialog() = DialogResult.OK Then
                m_myCell.SetSheetLabel(GetCurSheet(), .TxtSheetLb.Text)
            End If
            .Dispose()
        End With
    End Sub

    Public Function SheetProtected()
        MsgBox("需要对话框!")
    End Function

    Public Function SheetRelease()
        MsgBox("需要对话框!")
    End Function

    '页表格式
    Public Sub SortStyleSheet()
        m_myCell.SortStyleSheetDlg()
    End Sub

    '表页SQL
    Public Function SheetDataSource() As Boolean
        ' Hands the live configuration and the current sheet to the SQL dialog.
        If Not CheckDataSource() Then Return False

        Dim ofrm As New frm表页SQL
        With ofrm
            .Sheet = GetCurSheet
            .DataSource = m_dsSet
        End With
        ofrm.ShowDialog()
        ofrm.Dispose()
        Return True
    End Function

    '表页填值
    Public Function SheetFillData(ByVal bFill As Boolean) As Boolean
        ' Fills all sheets. The user is asked for parameter values only when none are held, when
        ' table 0 has no rows (GetParamValue then returns at once), or when fewer values than
        ' parameters are held; otherwise the held values are reused and only the names are
        ' refreshed. Passing False reopens the current file.
        If Not CheckDataSource() Then Return False
        If bFill Then
            If m_objCellParamValue Is Nothing OrElse m_dsSet.Tables(0).Rows.Count <= 0 OrElse m_objCellParamValue.Length < m_dsSet.Tables(0).Rows.Count Then
                If Not GetParamValue() Then
                    Return False
                End If
            Else
                SetParamName()
            End If

            Return FillAllSheetData()
        Else
            Return FileOpen(m_strCurFileName)
        End If
    End Function

    Public Function FillSheetData(ByVal bFill As Boolean) As Boolean
        If Not CheckDataSource() Then Return False

        ' Same parameter handling as SheetFillData, but only the current sheet is filled, through
        ' FillSheet.
        If bFill Then

            If m_objCellParamValue Is Nothing OrElse m_dsSet.Tables(0).Rows.Count <= 0 OrElse m_objCellParamValue.Length < m_dsSet.Tables(0).Rows.Count Then
                If Not GetParamValue() Then
                    Return False
                End If
            Else
                SetParamName()
            End If
            Return FillSheet()
        Else
            Return FileOpen(m_strCurFileName)
        End If
    End Function

    '显示网格线
    Public Sub ShowGridLines()
        ' Xor 1 flips the current grid-line state between 0 and 1.
        m_myCell.ShowGridLine(m_myCell.GetGridLineState(GetCurSheet) Xor 1, GetCurSheet)
    End Sub

    '显示分页线
    Public Sub ShowPageBreak(ByVal show As 显示分页线)
        m_myCell.ShowPageBreak(show)
        m_myCell.Refresh()

    End Sub

    '增加或撤销行列分页符
    Public Sub ColPageBreak(ByVal flag As 分页线)
        ' Sets or clears a page break at the current column; 分页线 passes 1 to insert and 0 to
        ' remove.
        m_myCell.SetColPageBreak(m_myCell.GetCurrentCol(), flag)

    End Sub

    Public Sub RowPageBreak(ByVal flag As 分页线)
        m_myCell.SetRowPageBreak(m_myCell.GetCurrentRow(), flag)

    End Sub

    '画自定义网格线
    Public Sub DrawNet(ByVal Draw As 绘画类型, ByVal Line As 线类型)
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
        m_myCell.DrawGridLine(iCol, iRow, lCol, lRow, Draw, Line, -1)
    End Sub

    '删除自定义网格线
    Public Sub ErasureNet(ByVal Draw As 绘画类型)
        Dim iCol As Integer
        Dim iRow As Integer
        Dim lCol As Integer
        Dim lRow As Integer
        m_myCell.GetSelectRange(iCol, iRow, lCol, lRow)
        m_myCell.ClearGridLine(iCol, iRow, lCol, lRow, Draw)
    End Sub

#End Region

#End Region

#End Region

#Region "内部函数"

    '别的类也需要访问,不设为私有
    Public Function IsModified() As Boolean
        ' Any control file name containing .dat is reported as unmodified regardless of edits, so
        ' SaveCurSheet never prompts for it.
        If DalteTia.clsString.IsStrContains(m_myCell.GetFileName, DataExtend) Then Return False
        ' Otherwise either the grid's own flag or pending changes in the configuration count.
        ' ReSetDs, OpenSetXML and SaveSetXML accept changes, so edits made through them do not
        ' show up here.
        Return m_myCell.IsModified() = 1 OrElse (Not m_dsSet Is Nothing AndAlso m_dsSet.HasChanges)
    End Function


    Public Function RunView(ByVal isfillsheet As Boolean) As Boolean
        Return RunView(Nothing, isfillsheet)
    End Function

    Public Function RunView(ByVal ParamValue() As Object, ByVal isfillsheet As Boolean) As Boolean
        Try
            ' The viewer is given a file path, so the report is saved first. An empty name goes
            ' through FileSave, the 新报表 placeholder through Save As, and a named file is saved
            ' without checking the result.
            If FileName = String.Empty Then
                MessageBox.Show("请先保存", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If Not FileSave() Then Return False
            ElseIf FileName = "新报表" Then
                MessageBox.Show("请先保存", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If Not FileSaveAs() Then Return False
            Else
                FileSave()
            End If

            ' The viewer gets the file path, the given parameter values (Nothing from the
            ' one-argument overload), the fill flag and m_dsUser. A DialogResult of No counts as
            ' failure, and its LastError is copied here.
            Dim oDlg As New SolvaBexEdit
            oDlg.Filename = FileName
            oDlg.ParamValue = ParamValue
            oDlg.IsFillSheet = isfillsheet
            oDlg.SetUserDataSet(m_dsUser)
            If oDlg.ShowDialog() = Windows.Forms.DialogResult.No Then
                m_strLastError = oDlg.LastError
                oDlg.Dispose()

                Return False
            End If
            oDlg.Dispose()
            Return True
        Catch ex As Exception

            m_strLastError = "异常错误" & ex.ToString
            Return False
        End Try
    End Function

    '获取当前单元格所规定的内容
    Private Function GetCurSelString() As String
        Return m_myCell.GetCellString(GetCurCol(), GetCurRow(), GetCurSheet())
    End Function


    '判断是否全选模式
    Private Function IsGridSelAll() As Boolean
        ' A whole-grid selection runs from 1,1 to the counts returned by GetCols and GetRows,
        ' which are one less than the control's totals.
        Dim sRow, hRow, sCol, hCol As Integer
        m_myCell.GetSelectRange(sCol, sRow, hCol, hRow)
        If sCol = 1 AndAlso sRow = 1 AndAlso hCol = GetCols() AndAlso hRow = GetRows() Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetCurSheet() As Integer
        Return m_myCell.GetCurSheet()
    End Function

    Public Function GetCols() As Integer
        ' Returns the control's column count minus one. The selection, append and row-insert
        ' helpers in this class use this reduced count.
        Return m_myCell.GetCols(GetCurSheet()) - 1
    End Function

    Public Function GetRows() As Integer
        Return m_myCell.GetRows(GetCurSheet()) - 1
    End Function

    Public Function GetCurRow() As Integer
        Return m_myCell.GetCurrentRow()
    End Function

    Public Function GetCurCol() As Integer
        Return m_myCell.GetCurrentCol()
    End Function

    Public Function GetCurImgIndex() As Integer
        Return m_myCell.GetCellImageIndex(GetCurCol(), GetCurRow(), GetCurSheet)
    End Function

    '询问是否保存
    Private Function SaveCurSheet() As Boolean
        ' True means continue and False means abort. Yes continues only if the save worked, No
        ' continues without saving, and Cancel aborts with an empty error so callers can tell it
        ' from a failed save.
        If m_bIsAskSave Then
            If IsModified() Then
                Select Case ShowMsg("是否保存对文件的更改!", MsgStyle.YesNoCancel)
                    Case Is = MsgBoxResult.Yes             '是
                        Return FileSave()
                    Case Is = MsgBoxResult.No              '否
                        Return True
                    Case Is = MsgBoxResult.Cancel          '取消
                        m_strLastError = String.Empty
                        Return False
                End Select
            End If
            Return True
        Else
            Return True
        End If
    End Function

    '显示最后一个错误
    Private Sub ShowError()
        Select Case m_strLastError
            Case Is <> String.Empty

                ShowMsg(m_strLastError, MsgStyle.Exclamation)
        End Select
    End Sub


#End Region

#Region "配置文件相关操作"
    Public Function OpenSetXML(ByVal strFileName As String) As DataSet
        Dim setFileName As String
        Dim dsExist As DataSet
        Dim dsNew As DataSet = Nothing

        Try
            ' The configuration path is the report path with .cll replaced by .xml, for example
            ' report.cll becomes report.xml.
            setFileName = clsString.Replace(strFileName, FileExtend, XMLExtend)
            ' A fresh empty configuration is built first. It is written out when no file exists
            ' yet, or passed with the loaded set to clsDataSource.UpdateDataSet when one does.
            dsExist = CreateNewSetXML()

            If Not FileLib.IsFileExists(setFileName, FileLib.路径判断条件.文件存在) Then
                dsNew = dsExist
                If dsNew Is Nothing Then
                    Return Nothing
                End If
                ' WriteSchema stores the column types with the data, so the file reloads with the
                ' same types.
                dsNew.WriteXml(setFileName, XmlWriteMode.WriteSchema)

            Else
                dsNew = New DataSet

                Dim oSettings As New XmlReaderSettings()
                ' DTD processing is prohibited and no resolver is set, so loading the file does
                ' not expand DTD entities or fetch referenced resources.
                oSettings.DtdProcessing = DtdProcessing.Prohibit
                oSettings.XmlResolver = Nothing
                Using oReader As XmlReader = XmlReader.Create(setFileName, oSettings)
                    dsNew.ReadXml(oReader)
                End Using

                clsDataSource.UpdateDataSet(dsNew, dsExist)

            End If
            ' AcceptChanges leaves the loaded set with no pending changes, so IsModified is False
            ' right after opening.
            dsNew.AcceptChanges()

            Return dsNew

        Catch ex As Exception
            m_strLastError = "打开配置文件失败!" & vbCrLf & ex.ToString
            Return Nothing

        Finally
            CommonFun.ClearObj(dsNew)
        End Try
    End Function

    Private Function SaveSetXML(ByVal strFileName As String) As Boolean
        Dim setFileName As String

        setFileName = clsString.Replace(strFileName, FileExtend, XMLExtend)

        ' Fails without touching the file when no configuration is loaded.
        If m_dsSet Is Nothing Then
            m_strLastError = "配置文件保存失败!(配置数据为空)"
            Return False
        End If

        Try
            ' Changes are accepted before writing, so IsModified stops reporting configuration
            ' edits once the save succeeds.
            m_dsSet.AcceptChanges()
            m_dsSet.WriteXml(setFileName, XmlWriteMode.WriteSchema)

            Return True

        Catch ex As Exception
            m_dsSet.RejectChanges()
            OutputLog(ex)
            m_strLastError = ex.ToString
            Return False
        End Try
    End Function

    Private Function CreateNewSetXML() As DataSet
        Dim dsNew As DataSet = Nothing

        Try
            Dim noColName As DataColumn
            Dim paramType As DataColumn
            Dim paramTypeName As DataColumn

            dsNew = New DataSet
            ' Table 0 (参数表) has one row per query parameter. CS holds the name, and the type text
            ' and type code default to 字符型 and 0.
            dsNew.Tables.Add(New DataTable("参数表"))

            With dsNew.Tables(0)

                .Columns.Add(New DataColumn("CS", GetType(String)))

                paramTypeName = New DataColumn("SJLXZWM", GetType(String))
                paramTypeName.DefaultValue = "字符型"

                paramType = New DataColumn("SJLX", GetType(Integer))
                paramType.DefaultValue = "0"

                .Columns.Add(paramTypeName)
                .Columns.Add(paramType)

            End With

            ' Table 1 (SQL) has one row per data source, keyed by sheet BYXH and table number BXH.
            ' BSQL is the query, BLX selects the fill layout, DYTC marks the source that switches
            ' on multi-sheet filling, and BZDHS is the row, column or per-sheet record count used
            ' by the layouts.
            dsNew.Tables.Add(New DataTable("SQL"))
            noColName = Nothing

            With dsNew.Tables(1)

                .Columns.Add(New DataColumn("BYXH", GetType(Integer)))
                .Columns.Add(New DataColumn("BXH", GetType(Integer)))
                .Columns.Add(New DataColumn("BMC", GetType(String)))
                .Columns.Add(New DataColumn("BSQL", GetType(String)))
                .Columns.Add(New DataColumn("BLX", GetType(Integer)))
                noColName = New DataColumn("DYTC", GetType(Boolean))         '考虑兼容性,再加一列
                ' Defaulting to False means new rows do not start multi-sheet filling.
                ' FillSheetData also reads a null DYTC as False.
                noColName.DefaultValue = False
                .Columns.Add(noColName)
                .Columns.Add(New DataColumn("BZDHS", GetType(Integer)))

            End With

            ' Table 2 (单元格数据属性) has one row per mapped cell, giving its sheet BYXH, row HH, column
            ' LH, owning source BXH and field name BZDM. XTZHB asks for a merge with the cell
            ' above when consecutive records repeat a value.
            dsNew.Tables.Add(New DataTable("单元格数据属性"))
            With dsNew.Tables(2)

                .Columns.Add(New DataColumn("BYXH", GetType(Integer)))
                .Columns.Add(New DataColumn("HH", GetType(Integer)))
                ' LH and BXH are typed as String even though they hold numbers. The filters built
                ' in OnePageFill compare BXH as quoted text, as in BYXH=0 and BXH='1'.
                .Columns.Add(New DataColumn("LH", GetType(String)))
                .Columns.Add(New DataColumn("BXH", GetType(String)))
                .Columns.Add(New DataColumn("BZDM", GetType(String)))
                .Columns.Add(New DataColumn("BZDLX", GetType(Integer)))
                .Columns.Add(New DataColumn("BZDYHS", GetType(String)))
                noColName = New DataColumn("XTZHB", GetType(Boolean))       '考虑兼容性,再加一列
                noColName.DefaultValue = False
                .Columns.Add(noColName)

            End With

            Return dsNew
        Catch ex As Exception
            m_strLastError = "生成配置文件失败!" & vbCrLf & ex.ToString
            Return Nothing
        Finally
            CommonFun.ClearObj(dsNew)
        End Try
    End Function
#End Region

#Region "填报数据"
    '检测是否已经配置数据源
    Private Function CheckDataSource() As Boolean
        If m_dsSet Is Nothing Then
            m_strLastError = "没有配置数据源!"
            Return False
        End If
        Return True
    End Function
    '获取参数(相当于是创建一个参数表)
    Public Function GetParamValue() As Boolean
        Dim iCount As Integer
        Try
            ' Builds a modal form at run time with one label and one text box per parameter row.
            ' With no parameters it succeeds without showing anything. Values already held fill
            ' the boxes in advance.
            iCount = m_dsSet.Tables(0).Rows.Count
            If iCount = 0 Then Return True
            SetParamName()

            Dim frm As Form = New Form
            Dim iLen As Integer = iCount
            Dim oLbl(iLen - 1) As Label
            Dim oTxt(iLen - 1) As TextBox
            Dim iLoop As Integer
            For iLoop = 0 To iLen - 1
                oLbl(iLoop) = New Label
                With oLbl(iLoop)
                    If iLoop = 0 Then
                        .Top = 20
                    Else
                        ' Rows stack downward. The first sits at top 20, and each later one is 25
                        ' lower (label height 20 plus a gap of 5).
                        .Top = oLbl(iLoop - 1).Top + oLbl(iLoop - 1).Height + 5
                    End If

                    ' Colons are stripped for the label, so :房屋ID is shown as 房屋ID.
                    .Text = Replace(m_strCellParamName(iLoop), ":", String.Empty)
                    .Left = 60
                    .Width = 100
                    .Height = 20
                    .AutoSize = False
                End With

                oTxt(iLoop) = New TextBox
                With oTxt(iLoop)
                    .Left = oLbl(iLoop).Left + oLbl(iLoop).Width
                    .Top = oLbl(iLoop).Top
                    .Width = 120
                    .Height = oLbl(iLoop).Height
                    If Not m_objCellParamValue Is Nothing AndAlso iLoop < m_objCellParamValue.Length Then .Text = m_objCellParamValue(iLoop).ToString
                End With

                ' Enter in any box sends a Tab to move focus on. The last box also gets
                ' TextBox_KeyDown, so Enter there closes the form with OK.
                AddHandler oTxt(iLoop).KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf FrmKeyDown)
                frm.Controls.Add(oLbl(iLoop))
                frm.Controls.Add(oTxt(iLoop))

            Next
            frm.StartPosition = FormStartPosition.CenterScreen

            AddHandler oTxt(iCount - 1).KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf TextBox_KeyDown)

            Dim OKbtn As Button = New Button
            With OKbtn
                .Text = "确定"
                .Top = oLbl(iCount - 1).Top + 30
                .Left = oTxt(iCount - 1).Left - 20
                .DialogResult = DialogResult.OK
            End With
            frm.Controls.Add(OKbtn)
            ' With a single parameter, the OK button is also the form's accept button.
            If iCount = 1 Then frm.AcceptButton = OKbtn

            With frm
                .MaximizeBox = False
                .MinimizeBox = False
                .Text = "请输入参数值："
                .StartPosition = FormStartPosition.CenterParent
                .Height = 100 + oLbl(iCount - 1).Top
                .Width = oTxt(iCount - 1).Width + oTxt(iCount - 1).Left + 60
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .ShowInTaskbar = False
            End With


            ' OK replaces the held values with the typed texts as strings. Any other close clears
            ' them and returns False with an empty error, which callers treat like a user cancel.
            If frm.ShowDialog(MyCell.TopLevelControl) = DialogResult.OK Then
                ReDim m_objCellParamValue(iCount - 1)
                For iLoop = 0 To iCount - 1
                    m_objCellParamValue(iLoop) = oTxt(iLoop).Text
                Next
                frm.Dispose()
            Else
                frm.Dispose()
                m_objCellParamValue = Nothing
                m_strLastError = String.Empty
                Return False
            End If

            Return True
        Catch ex As Exception
            OutputLog(ex)
            m_strLastError = "获取参数值失败!" & vbCrLf & ex.ToString
            m_objCellParamValue = Nothing
            Return False
        End Try
    End Function

    Private Function SetParamName() As Boolean
        Dim iRowCount As Integer
        Try
            iRowCount = m_dsSet.Tables(0).Rows.Count
            ' With no parameter rows the names are left as they were, which can be Nothing or the
            ' names from an earlier file.
            If iRowCount = 0 Then Return True

            ReDim m_strCellParamName(iRowCount - 1)
            For iLoop As Integer = 0 To iRowCount - 1
                m_strCellParamName(iLoop) = m_dsSet.Tables(0).Rows(iLoop).Item("CS").ToString
            Next
            Return True
        Catch ex As Exception
            OutputLog(ex)
            Return False
        End Try
    End Function

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            CType(CType(sender, TextBox).Parent, Form).DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub FrmKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            e.Handled = True
        End If
    End Sub
    '填充当前表页
    Public Function FillSheet() As Boolean
        Dim iSheet As Integer
        iSheet = GetCurSheet()
        Return FillSheetData(iSheet)

    End Function

    '获取表页SQL数据,填报表页数据
    Public Function FillSheetData(ByVal dsSheetSet As DataSet) As Boolean
        Dim sheetSQLs() As String           '表页SQL
        Dim sheetSQLTypes() As Integer      '表页SQL类型(单一数据、供名填充、分页填充)
        Dim sheetData As DataSet            '表页SQL对应的数据
        Dim iMoreDataIndex As Integer
        Dim iSheetSQLCount As Integer
        Dim bMultiPageFill As Boolean
        Dim oSheetSetRows As DataRow
        Try
            ' Collects each source's SQL, with line breaks turned into spaces, and its layout type
            ' in table 1 row order. The tables returned by GetDataBySQLs line up with those rows
            ' by index.
            iSheetSQLCount = dsSheetSet.Tables(1).Rows.Count
            ReDim sheetSQLs(iSheetSQLCount - 1)
            ReDim sheetSQLTypes(iSheetSQLCount - 1)
            bMultiPageFill = False
            iMoreDataIndex = -1
            For iRowLoop As Integer = 0 To iSheetSQLCount - 1
                oSheetSetRows = dsSheetSet.Tables(1).Rows(iRowLoop)
                sheetSQLs(iRowLoop) = clsString.Replace(oSheetSetRows.Item("BSQL").ToString, vbCrLf, " ")
                sheetSQLTypes(iRowLoop) = CInt(oSheetSetRows.Item("BLX"))
                ' Only the first source with DYTC set is recorded, and its index drives
                ' MultiPageFill. After that, DYTC is no longer read. A null DYTC counts as False.
                If Not bMultiPageFill Then
                    If oSheetSetRows.Table.Columns.Contains("DYTC") Then
                        bMultiPageFill = CBool(IIf(oSheetSetRows.IsNull("DYTC"), False, oSheetSetRows.Item("DYTC")))
                        If bMultiPageFill Then iMoreDataIndex = iRowLoop
                    End If
                End If

                oSheetSetRows = Nothing
            Next

            ' Nothing means fetching failed. m_strLastError already holds the reason and is copied
            ' into the structured error.
            sheetData = GetDataBySQLs(sheetSQLs, sheetSQLTypes)
            If sheetData Is Nothing Then
                m_sLastError.Type = 消息类型.错误
                m_sLastError.Message = m_strLastError
                m_sLastError.DetailMsg = m_strLastError
                Return False
            End If

            ' With ReplaceWhenEmpty on, every mapped cell in the given configuration goes through
            ' ClearSheetData before any value is written.
            If m_bReplaceWhenEmpty Then ClearSheetData(dsSheetSet)
            ' DYTC on any source switches to multi-sheet filling. Otherwise each source is written
            ' into its own configured sheet.
            If bMultiPageFill Then
                If Not MultiPageFill(dsSheetSet, sheetData, iMoreDataIndex) Then Return False
            Else
                If Not OnePageFill(dsSheetSet, sheetData) Then Return False
            End If
            ' Formulas are recalculated after every value is in, and the view then jumps to A1 of
            ' the current sheet.
            m_myCell.CalculateAll()
            m_myCell.Refresh()
            m_myCell.GoTo("A1", m_myCell.GetCurSheet())
            Return True
        Catch ex As Exception
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "填充表页数据出现异常!"
            m_sLastError.DetailMsg = ex
            WriteLog(m_sLastError)
            Return False
        Finally
            If Not FillSheetData Then
                WriteLog(m_sLastError)
                m_strLastError = m_sLastError.Message
            End If
        End Try
    End Function

    Private Function MultiPageFill(ByVal dsSheetSet As DataSet, ByVal dsSheetData As DataSet, ByVal iMultiPageCountTableIndex As Integer) As Boolean
        Dim oMorePageCountRow As Integer
        Dim iCurSheet As Integer
        Dim iMultiPageCountTable As Integer
        Dim iSheetCount As Integer

        ' The sheet count is the DYTC source's record count divided by its BZDHS records per
        ' sheet, rounded up, and BZDHS 0 is read as 1. Example: 45 records with BZDHS 20 give
        ' Ceiling(2.25) = 3 sheets.
        iMultiPageCountTable = dsSheetData.Tables(iMultiPageCountTableIndex).Rows.Count
        Dim oMoreTableSet As DataRow = dsSheetSet.Tables(1).Rows(iMultiPageCountTableIndex)
        oMorePageCountRow = CInt(oMoreTableSet.Item("BZDHS"))
        If oMorePageCountRow = 0 Then oMorePageCountRow = 1
        iSheetCount = Math.Ceiling(iMultiPageCountTable / oMorePageCountRow)

        iCurSheet = 0
        ' Sheet 0 is the template. Count minus one sheets are inserted after it, and each one
        ' becomes a copy of sheet 0 before any value is written, so every page starts from the
        ' same layout.
        m_myCell.InsertSheet(1, iSheetCount - 1)
        For iLoop As Integer = 1 To iSheetCount - 1
            m_myCell.CopySheet(iLoop, iCurSheet)
        Next

        ' After a successful fill, the last generated sheet becomes the current one.
        If Not FillMorePageData(dsSheetSet, dsSheetData, iSheetCount) Then
            Return False
        Else
            m_myCell.SetCurSheet(iSheetCount - 1)
            Return True
        End If

    End Function

    Private Function OnePageFill(ByVal dsSheetSet As DataSet, ByVal dsSheetData As DataSet) As Boolean
        Dim iTableSetCount As Integer
        iTableSetCount = dsSheetSet.Tables(1).Rows.Count
        Dim sTableSetTable As String = String.Empty
        Dim oTableSetRows As DataRow = Nothing
        Dim iCellType As Integer = -1
        Dim oDataTable As DataTable = Nothing
        Dim oCellSetRows() As DataRow = Nothing
        Dim iCurTable As Integer = -1
        ' Source i in table 1 reads data table i. Its cells are selected by sheet number and table
        ' number, and a source with no mapped cells is skipped.
        For iTableLoop As Integer = 0 To iTableSetCount - 1
            oTableSetRows = dsSheetSet.Tables(1).Rows(iTableLoop)
            oDataTable = dsSheetData.Tables(iTableLoop)
            sTableSetTable = String.Format("BYXH={0} and BXH='{1}'", oTableSetRows.Item("BYXH"), oTableSetRows.Item("BXH"))
            oCellSetRows = dsSheetSet.Tables(2).Select(sTableSetTable)
            If Not oCellSetRows Is Nothing AndAlso oCellSetRows.Length > 0 Then
                iCurTable = CInt(oTableSetRows.Item("BYXH"))
                ' BLX 0 writes the first record into fixed cells. Types 1 to 3 grow rows downward,
                ' and type 4 spreads records across columns. Any other type stops the fill with a
                ' warning.
                Select Case CInt(oTableSetRows.Item("BLX"))
                    Case 0
                        If Not FillOneData(iCurTable, oTableSetRows, oDataTable, oCellSetRows) Then
                            Return False
                        End If
                    Case 1, 2, 3
                        If Not HorizontalFillMoreData(iCurTable, oTableSetRows, oDataTable, oCellSetRows) Then
                            Return False
                        End If

                    Case 4
                        If Not VerticalFillMoreData(iCurTable, oTableSetRows, oDataTable, oCellSetRows) Then
                            Return False
                        End If
                    Case Else
                        m_sLastError.Type = 消息类型.警告
                        m_sLastError.Message = "表类型不支持多页类型!"
                        m_sLastError.DetailMsg = m_sLastError.Message
                        Return False
                End Select
            End If
        Next
        Return True
    End Function

#Region "表类型一:单一数据"
    Private Function FillOneData(ByVal iCurSheet As Integer, ByVal drTableSet As DataRow, ByVal dtSheetData As DataTable, ByVal drCellSets() As DataRow) As Boolean
        ' An empty result leaves the cells as they are and is not an error. Only the first record
        ' is used.
        If dtSheetData.Rows.Count <= 0 Then Return True

        If Not FillOneData(iCurSheet, drTableSet, dtSheetData.Rows(0), drCellSets) Then
            Return False
        End If

        Return True
    End Function
    Private Function FillOneData(ByVal iCurSheet As Integer, ByVal drTableSet As DataRow, ByVal drSheetData As DataRow, ByVal drCellSets() As DataRow) As Boolean
        Dim drCellSet As DataRow
        Dim oCellData As Object
        For Each drCellSet In drCellSets
            ' BZDM names the field to read from the data row.
            oCellData = drSheetData.Item(drCellSet.Item("BZDM"))

            ' Binary values are treated as images: they are written to a temp file, added to the
            ' control's image list and placed in the cell. Every other value goes through
            ' SetCellValue as text.
            If TypeOf oCellData Is Byte() Then
                Try
                    Dim strFileName As String = My.Computer.FileSystem.GetTempFileName
                    FileLib.WriteFile(CType(oCellData, Byte()), strFileName)
                    m_myCell.SetCellImage(CInt(drCellSet.Item("LH").ToString()), _
                    CInt(drCellSet.Item("HH").ToString()), _
                    iCurSheet, _
                    m_myCell.AddImage(strFileName), 0, 2, 2)
                Catch ex As Exception
                    m_sLastError.Type = 消息类型.错误
                    m_sLastError.Message = "填充图片数据出现异常!"
                    m_sLastError.DetailMsg = ex
                    Return False
                End Try

            Else
                SetCellValue(iCurSheet, 0, CInt(drCellSet.Item("LH").ToString), CInt(drCellSet.Item("HH").ToString), oCellData.ToString())

            End If
        Next

        Return True
    End Function

#End Region

#Region "横向多数据"
    '多数据项的横向多数据
    Private Function HorizontalFillMoreData(ByVal iCurSheet As Integer, ByVal drTableSet As DataRow, ByVal dtSheetData As DataTable, ByVal drCellSets() As DataRow) As Boolean
        Dim sheetTableType, sheetDrawGridData, sheetCellDataRows, iDataRowIndex As Integer
        Dim iLastRowIndex, iBottomTitleTopRow, iBottomTitleBottomRow As Integer
        Dim iDataRowCount As Integer
        Dim iStartRecordRow As Integer
        ' BZDHS is the row limit per page, and a null value is read as -1. The first mapped cell's
        ' row HH is the template data row.
        sheetTableType = CInt(drTableSet.Item("BLX"))
        iLastRowIndex = GetRows()       '表页最大行
        sheetCellDataRows = CInt(IIf(drTableSet.IsNull("BZDHS"), -1, drTableSet.Item("BZDHS")))
        iStartRecordRow = CInt(drCellSets(0).Item("HH"))
        iDataRowCount = dtSheetData.Rows.Count

        sheetDrawGridData = -1
        iDataRowIndex = -1
        Select Case sheetTableType
            ' Type 1 inserts one row per record at the template. Type 2 writes into existing rows,
            ' capped at BZDHS unless that is 0. Type 3 pads the record count to a multiple of
            ' BZDHS, so every page gets the same number of rows.
            Case 1
                '动态生成数据行, 只指定了最小行
                sheetDrawGridData = SetDrawGridData(iCurSheet, iDataRowCount, iStartRecordRow, sheetCellDataRows)
                ' For types 1 and 3 the style source is the last row of the block, which is where
                ' the original template row ends up after the inserts. Example: template row 5
                ' with 12 records fills rows 5 to 16 and takes styles from row 16.
                iDataRowIndex = iStartRecordRow + sheetDrawGridData - 1
            Case 2
                '必须设置行数!
                If sheetCellDataRows = 0 OrElse iDataRowCount < sheetCellDataRows Then
                    sheetDrawGridData = iDataRowCount
                Else
                    sheetDrawGridData = sheetCellDataRows
                End If
                iDataRowIndex = iStartRecordRow
            Case 3
                sheetDrawGridData = SetFixGridData(iCurSheet, iDataRowCount, iStartRecordRow, sheetCellDataRows)
                iDataRowIndex = iStartRecordRow + sheetDrawGridData - 1
        End Select


        iBottomTitleTopRow = -1
        iBottomTitleBottomRow = -1
        m_myCell.PrintGetBottomTitle(iBottomTitleTopRow, iBottomTitleBottomRow)
        ' A bottom print title that is not on the last row moves down by the number of filled rows
        ' minus one, so it stays below the data. Example: title rows 8 and 9 with 12 rows filled
        ' become rows 19 and 20.
        If iBottomTitleTopRow <> 0 AndAlso iBottomTitleBottomRow <> 0 AndAlso iBottomTitleTopRow <> iLastRowIndex AndAlso iBottomTitleBottomRow <> iLastRowIndex Then
            iBottomTitleTopRow = iBottomTitleTopRow + (sheetDrawGridData - 1)
            iBottomTitleBottomRow = iBottomTitleBottomRow + (sheetDrawGridData - 1)
            m_myCell.PrintSetBottomTitle(iBottomTitleTopRow, iBottomTitleBottomRow)
        End If


        If Not HorizontalFillGridData(iCurSheet, drCellSets, dtSheetData, 0, sheetDrawGridData, iDataRowIndex) Then
            Return False
        End If

        Return True
    End Function


#End Region

#Region "竖向多数据"
    '获取竖向多数据
    Private Function VerticalFillMoreData(ByVal iCurSheet As Integer, ByVal drTableSet As DataRow, ByVal dtSheetData As DataTable, ByVal drCellSets() As DataRow) As Boolean
        Dim sheetTableType, sheetCellDataCols, sheetDrawGridData As Integer
        Dim iTotleCols As Integer
        Dim iStartRecordCol As Integer
        Dim iDataRowCount As Integer
        sheetTableType = CInt(drTableSet.Item("BLX"))
        iTotleCols = GetCols()
        ' BZDHS here limits columns. The number of records written is the record count capped at
        ' BZDHS, with 0 meaning no cap. Records go rightwards from the first mapped cell's column.
        sheetCellDataCols = CInt(IIf(drTableSet.IsNull("BZDHS"), -1, drTableSet.Item("BZDHS")))
        iStartRecordCol = CInt(drCellSets(0).Item("LH"))
        iDataRowCount = dtSheetData.Rows.Count

        sheetDrawGridData = -1
        If sheetCellDataCols = 0 OrElse iDataRowCount < sheetCellDataCols Then
            sheetDrawGridData = iDataRowCount
        Else
            sheetDrawGridData = sheetCellDataCols
        End If

        ' The starting column also serves as the style column for every written column.
        If Not VerticalFillGridData(iCurSheet, drCellSets, dtSheetData, 0, sheetDrawGridData, iStartRecordCol) Then Return False

        Return True
    End Function

#End Region
    '多数据项的多页多数据
    Private Function FillMorePageData(ByVal dsSheetSet As DataSet, ByVal dsSheetData As DataSet, ByVal iSheetCount As Integer) As Boolean
        Dim iTableSetCount, iSheetRowCount, iCurSheet, iStartRecordCol, iMaxColSpan As Integer
        Dim oTableSetRows As DataRow = Nothing
        iTableSetCount = dsSheetSet.Tables(1).Rows.Count
        Dim sTableSetTable As String = String.Empty
        Dim oCellSetRows() As DataRow = Nothing
        Dim iCurTable As Integer = -1
        iCurSheet = -1
        iStartRecordCol = -1
        iMaxColSpan = -1

        For iTableLoop As Integer = 0 To iTableSetCount - 1
            oTableSetRows = dsSheetSet.Tables(1).Rows(iTableLoop)
            ' BLX decides how each source spreads over the copied sheets. Type 0 repeats the first
            ' record on every sheet, type 5 puts record i on sheet i, and type 6 puts BZDHS
            ' records per sheet across columns. Other types stop the fill.
            iCurTable = CInt(oTableSetRows.Item("BLX"))
            iSheetRowCount = CInt(oTableSetRows.Item("BZDHS"))
            sTableSetTable = String.Format("BYXH={0} and BXH='{1}'", oTableSetRows.Item("BYXH"), oTableSetRows.Item("BXH"))
            oCellSetRows = dsSheetSet.Tables(2).Select(sTableSetTable)

            Select Case iCurTable
                Case 0      '多数据多表页平铺
                    For iSheetLoop As Integer = 0 To iSheetCount - 1
                        If Not FillOneData(iSheetLoop, oTableSetRows, dsSheetData.Tables(iTableLoop), oCellSetRows) Then Return False
                    Next

                Case 5      '多数据多页按行挨页数据
                    For iSheetLoop As Integer = 0 To iSheetCount - 1
                        ' Type 5 needs at least one record per sheet, because Rows(i) raises an
                        ' exception when the index is past the last record, and FillSheetData's
                        ' handler then reports it.
                        Dim oSheetData As DataRow = dsSheetData.Tables(iTableLoop).Rows(iSheetLoop)
                        If Not FillOneData(iSheetLoop, oTableSetRows, oSheetData, oCellSetRows) Then Return False
                    Next
                Case 6
                    For iSheetLoop As Integer = 0 To iSheetCount - 1            '页表数
                        ' Sheet n starts at record n times BZDHS. Example: with BZDHS 20, sheet 2
                        ' starts at record 40 and writes up to 20 records from the first mapped
                        ' column.
                        iStartRecordCol = iSheetLoop * iSheetRowCount
                        iMaxColSpan = CInt(oCellSetRows(0).Item("LH"))
                        If Not VerticalFillGridData(iSheetLoop, oCellSetRows, dsSheetData.Tables(iTableLoop), iStartRecordCol, iSheetRowCount, iMaxColSpan) Then Return False
                    Next
                Case Else
                    m_sLastError.Type = 消息类型.警告
                    m_sLastError.Message = "表类型只支持单一数据和多页类型!"
                    m_sLastError.DetailMsg = m_sLastError.Message
                    Return False

            End Select
        Next

        Return True
    End Function

#Region "多数据显示"


    '******************************************************************************
    'Parameters: iCurSheet      当前表页索引
    '            iDataCount     数据行数
    '            iStartRow      表的起始行
    '            iMaxRows       多数据时指定的最大行数
    '******************************************************************************
    Private Function SetDrawGridData(ByVal iCurSheet As Integer, ByVal iDataCount As Integer, _
            ByVal iStartRow As Integer, ByVal iMaxRows As Integer) As Integer
        Dim sheetDrawGridData As Integer        '最后设置的行数

        ' The target row count is the record count itself. InsertGridRow then adds the rows and
        ' page breaks.
        sheetDrawGridData = iDataCount
        InsertGridRow(iCurSheet, sheetDrawGridData, iMaxRows, iStartRow)

        Return sheetDrawGridData
    End Function

    Private Function SetFixGridData(ByVal iCurSheet As Integer, ByVal iDataCount As Integer, _
            ByVal iStartRow As Integer, ByVal iMaxRows As Integer) As Integer
        Dim sheetFixGridData As Integer        '最后设置的行数
        Dim remainRows As Integer       '剩余行数
        ' Rounds the record count up to the next multiple of iMaxRows. Example: 23 records with 10
        ' per page leave 3, so 7 blank rows are added, making 30. An iMaxRows of 0 makes Mod
        ' throw, so type 3 needs BZDHS set.
        sheetFixGridData = iDataCount
        remainRows = iDataCount Mod iMaxRows
        If remainRows > 0 Then sheetFixGridData += iMaxRows - remainRows
        InsertGridRow(iCurSheet, sheetFixGridData, iMaxRows, iStartRow)

        Return sheetFixGridData

    End Function

    Private Sub InsertGridRow(ByVal iCurSheet As Integer, ByVal iInsRowsCount As Integer, ByVal iMaxRows As Integer, ByVal iStartRow As Integer)
        Dim iInsRow, iSourceStartCol As Integer
        iSourceStartCol = iStartRow
        iInsRow = iStartRow
        '应排除数据行中含有"合计类"行
        Dim iReleaseRows As New List(Of Integer)

        ' Inserts count minus one rows, because the template row holds one record. Each InsertRow
        ' call returns the template's new position, so the next insert again goes above it.
        ' Example: template row 5 and 12 records give rows 5 to 15 new, with the template at 16.
        For iLoop As Integer = 0 To iInsRowsCount - 2
            iInsRow = InsertRow(iInsRow, iCurSheet)
        Next

        If iMaxRows > 0 Then
            ' With a per-page limit, a row page break is set every iMaxRows rows from the start
            ' row up to the final template position. Example: start 5, limit 10 and 25 rows give
            ' breaks at 15 and 25.
            For iRowPageBreak As Integer = iStartRow + iMaxRows To iInsRow Step iMaxRows
                m_myCell.SetRowPageBreak(iRowPageBreak, 1)
            Next
        End If
    End Sub

    Private Sub SetGridRowStyle(ByVal iCurSheet As Integer, ByVal iInsRow As Integer, ByVal iInsCol As Integer, ByVal iStyleRow As Integer)
        ' Copies the style row's cell format into the new row at the same column, and gives the
        ' new row the style row's height in mode 1.
        SetGridCellStyle(iCurSheet, iInsRow, iInsCol, iStyleRow, iInsCol)
        m_myCell.SetRowHeight(1, m_myCell.GetRowHeight(1, iStyleRow, iCurSheet), iInsRow, iCurSheet)
    End Sub

    Private Sub SetGridColStyle(ByVal iCurSheet As Integer, ByVal iInsRow As Integer, ByVal iInsCol As Integer, ByVal iStyleCol As Integer)
        SetGridCellStyle(iCurSheet, iInsRow, iInsCol, iInsRow, iStyleCol)
    End Sub

    Private Sub SetGridCellStyle(ByVal iCurSheet As Integer, ByVal iInsRow As Integer, ByVal iInsCol As Integer, ByVal iStyleRow As Integer, ByVal iStyleCol As Integer)
        ' Copies font size, font style, alignment, font, text style, orientation, formula, number
        ' type, digital setting and hide-zero flag from the style cell, one call each.
        m_myCell.SetCellFontSize(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellFontSize(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellFontStyle(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellFontStyle(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellAlign(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellAlign(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellFont(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellFont(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellTextStyle(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellTextStyle(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellTextOrientation(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellTextOrientation(iStyleCol, iStyleRow, iCurSheet))
        '公式设置待定，因为存在相对位置
        m_myCell.SetFormula(iInsCol, iInsRow, iCurSheet, m_myCell.GetFormula(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellNumType(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellNumType(iStyleCol, iStyleRow, iCurSheet))

        m_myCell.SetCellDigital(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellDigital(iStyleCol, iStyleRow, iCurSheet))
        m_myCell.SetCellHideZero(iInsCol, iInsRow, iCurSheet, m_myCell.GetCellHideZero(iStyleCol, iStyleRow, iCurSheet))
    End Sub

    Private Function SetGridRowValue(ByVal iCurSheet As Integer, ByVal drCellSet As DataRow, ByVal dtSheetData As DataTable, _
             ByVal iInsRow As Integer, ByVal iInsCol As Integer, ByVal iDataRowLoop As Integer) As Boolean
        Dim sCellItem As String, sCellValue As String
        ' Writes the record's BZDM field into the target cell. When XTZHB is set and the previous
        ' record had the same text, the cell is merged into the block above. Example: records A,
        ' A, B in rows 5 to 7 merge rows 5 and 6 and leave row 7 alone.
        sCellItem = drCellSet.Item("BZDM").ToString()
        sCellValue = dtSheetData.Rows(iDataRowLoop).Item(sCellItem).ToString()
        SetCellValue(iCurSheet, 0, iInsCol, iInsRow, sCellValue)
        If iDataRowLoop > 0 AndAlso drCellSet.Table.Columns.Contains("XTZHB") Then
            '上行是否相同(是否需要与上方相同,然后合并)
            Dim bAgaibt As Boolean = CBool(drCellSet.Item("XTZHB"))
            If bAgaibt Then
                Dim sRowStr As String = dtSheetData.Rows(iDataRowLoop - 1).Item(sCellItem).ToString()
                If sRowStr = sCellValue Then
                    Dim iInsColFir As Integer = 0
                    Dim iInsColSec As Integer = 0
                    Dim iInsRowFir As Integer = 0
                    Dim iInsRowSec As Integer = 0
                    ' The merge block holding the cell above is looked up first, so a run of three
                    ' equal values extends one merge from its first row instead of forming
                    ' separate pairs.
                    m_myCell.GetMergeRange(iInsCol, iInsRow - 1, iInsColFir, iInsRowFir, iInsColSec, iInsRowSec)
                    m_myCell.MergeCells(iInsColFir, iInsRowFir, iInsColSec, iInsRow)
                End If

            End If

        End If

        Return True
    End Function

    Private Function HorizontalFillGridData(ByVal iCurSheet As Integer, ByVal drCellSets() As DataRow, ByVal dtSheetData As DataTable, _
            ByVal iStartDataRow As Integer, ByVal iCellDataRows As Integer, ByVal iStyleRow As Integer) As Boolean
        Dim iInsRow As Integer = -1       '实际被设置了数据的行  
        Dim iInsCol As Integer = -1       '实际的列索引
        Dim iDataRowCount As Integer        '数据行数
        Dim drCellSet As DataRow = Nothing      '对应数据表的每一条数据集
        Dim iRowFirstCol, iRowFirstRow As Integer
        Dim iColSpan As Integer
        Dim iOffsetRow As Integer

        iDataRowCount = dtSheetData.Rows.Count
        ' The first mapped cell's row (HH) and column (LH) seed the loop, and the merged height at
        ' that cell sets the step, so a template spanning two rows places records two rows apart.
        iRowFirstCol = CInt(drCellSets(0).Item("HH"))
        iRowFirstRow = CInt(drCellSets(0).Item("LH"))
        iColSpan = GetRowSpan(iRowFirstCol, iRowFirstRow, iCurSheet)
        iOffsetRow = 0
        ' The loop runs over record indexes from iStartDataRow for iCellDataRows slots, and the
        ' counter advances by the same span. Example: with span 1 and 12 slots, records 0 to 11 go
        ' to rows HH to HH + 11.
        For iRowLoop As Integer = iStartDataRow To iStartDataRow + iCellDataRows - 1 Step iColSpan
            iInsRow = iRowFirstCol + iOffsetRow                '需设置数据的实际行号
            For iColLoop As Integer = 0 To drCellSets.Length - 1
                drCellSet = drCellSets(iColLoop)
                iInsCol = CInt(drCellSet.Item("LH"))      '取得设置格式的列索引
                SetGridRowStyle(iCurSheet, iInsRow, iInsCol, iStyleRow)
                ' Slots past the last record receive only the style, which is how type 3 padding
                ' rows end up formatted but blank.
                If iRowLoop < iDataRowCount Then
                    If Not SetGridRowValue(iCurSheet, drCellSet, dtSheetData, iInsRow, iInsCol, iRowLoop) Then
                        Return False
                    End If
                End If
            Next
            iOffsetRow += iColSpan
        Next

        Return True
    End Function

    '竖向多数据中可能出现列合并
    Private Function VerticalFillGridData(ByVal iCurSheet As Integer, ByVal drCellSets() As DataRow, ByVal dtSheetData As DataTable, _
            ByVal iStartDataRow As Integer, ByVal iCellDataCols As Integer, ByVal iStyleCol As Integer) As Boolean
        Dim iInsRow As Integer = -1       '实际被设置了数据的行  
        Dim iInsCol As Integer = -1       '实际的列索引
        Dim iDataRowCount As Integer        '数据行数
        Dim drCellSet As DataRow = Nothing      '对应数据表的每一条数据集
        Dim iStartRecordRow As Integer '记录起始行,不同的记录用到

        Dim colmonumber As Integer '取样列的合并列数
        Dim rowmonumber As Integer '取样行的合并行数
        iDataRowCount = dtSheetData.Rows.Count
        iInsCol = -1
        iStartRecordRow = 0
        rowmonumber = 0
        colmonumber = 1
        ' For each mapped cell, records go rightwards along its row from its column. The step is
        ' the widest merge width among all mapped cells, so merged columns are not split. Example:
        ' a field at column 3 with a widest span of 2 gets records in columns 3, 5 and 7.
        For iRowLoop As Integer = 0 To drCellSets.Length - 1
            drCellSet = drCellSets(iRowLoop)
            iInsRow = CInt(drCellSet.Item("HH"))
            iInsCol = CInt(drCellSet.Item("LH"))
            iStartRecordRow = iStartDataRow '每列开始数据行均为起始行
            rowmonumber = 0
            colmonumber = GetMoreDataColMaxColSpan(iCurSheet, drCellSets)
            For iColLoop As Integer = iStartRecordRow To iStartRecordRow + iCellDataCols - 1
                SetGridColStyle(iCurSheet, iInsRow, iInsCol, iStyleCol)

                If iColLoop < iDataRowCount Then
                    If Not SetGridRowValue(iCurSheet, drCellSet, dtSheetData, iInsRow, iInsCol, iColLoop) Then
                        Return False
                    End If
                End If
                iInsCol += colmonumber
            Next

        Next
        Return True
    End Function

    '多数据项的起始行求当前页面最大的合并列数
    Private Function GetMoreDataColMaxColSpan(ByVal iCurSheet As Integer, ByVal drCellSets() As DataRow) As Integer
        Dim iInsRow As Integer = -1       '实际被设置了数据的行  
        Dim iInsCol As Integer = -1       '实际的列索引
        Dim iMergedColCount As Integer = 1      '当前内容合并列数
        Dim iMaxColSpan As Integer = 1      '最大合并列数

        ' Returns the largest column span of any mapped cell, and never less than 1.
        For iRowLoop As Integer = 0 To drCellSets.Length - 1
            iInsRow = CInt(drCellSets(iRowLoop).Item("HH"))
            iInsCol = CInt(drCellSets(iRowLoop).Item("LH"))
            iMergedColCount = GetColSpan(iInsRow, iInsCol, iCurSheet)
            If iMergedColCount > iMaxColSpan Then iMaxColSpan = iMergedColCount
        Next
        Return iMaxColSpan
    End Function

    '在每次填充表页前清除全部单元格
    Private Sub ClearSheetData(ByVal dsSheetSet As DataSet)
        Dim drCellSet As DataRow
        Dim iTableStartRow As Integer = -1
        Dim iTableStartCol As Integer = -1
        Dim iTableSheet As Integer = -1
        ' Passes an empty string to S for every mapped cell of every sheet listed in the given
        ' configuration.
        For iRowLoop As Integer = 0 To dsSheetSet.Tables(2).Rows.Count - 1
            drCellSet = dsSheetSet.Tables(2).Rows(iRowLoop)
            iTableStartRow = CInt(drCellSet.Item("HH"))
            iTableStartCol = CInt(drCellSet.Item("LH"))
            iTableSheet = CInt(drCellSet.Item("BYXH"))
            m_myCell.S(iTableStartCol, iTableStartRow, iTableSheet, "")
        Next
    End Sub

    '清空指定表索引的表的数据
    '该方法删除了合并中的数据,合并仍保留,不会收缩合并
    Private Sub ClearDataOfTabel(ByVal dsSheetSet As DataSet, ByVal iTableIndex As Integer)
        Dim oCellRows As DataRow
        Dim iTableStartRow As Integer = -1
        Dim iTableStartCol As Integer = -1
        Dim iTableSheet As Integer = -1
        Dim odrCellSets() As DataRow
        Dim iLoop As Integer

        ' The filter compares BXH without quotes, as in BXH = 2. When no cell matches, nothing
        ' happens.
        odrCellSets = dsSheetSet.Tables(2).Select(String.Format("BXH = {0}", iTableIndex))
        If odrCellSets Is Nothing OrElse odrCellSets.Length <= 0 Then
            Exit Sub
        End If
        For iLoop = 0 To odrCellSets.Length - 1
            oCellRows = odrCellSets(iLoop)
            iTableStartRow = CInt(oCellRows.Item("HH"))
            iTableStartCol = CInt(oCellRows.Item("LH"))
            iTableSheet = CInt(oCellRows.Item("BYXH"))
            m_myCell.S(iTableStartCol, iTableStartRow, iTableSheet, "")
        Next

    End Sub

    ''' <summary>
    ''' Alternative fill that does all the work in one method. It reads cell mappings from m_dsSet
    ''' rather than from the passed set, and it never copies sheets for multi-sheet filling.
    ''' </summary>
    Public Function FillSheetData1(ByVal dsSheetSet As DataSet) As Boolean
        Dim sheetSQLs() As String           '表页SQL
        Dim sheetSQLTypes() As Integer      '表页SQL类型
        Dim sheetIndexes() As Integer       '表页索引
        Dim tableIndexes() As Integer       '表索引
        Dim moreCounts() As Integer         '每页记录数
        Dim sheetData As DataSet            '表页SQL对应的数据
        Dim iMoreDataIndex As Integer
        Dim iSheetSQLCount As Integer
        Dim bMultiPageFill As Boolean
        Dim oSheetSetRows As DataRow
        Dim iLastRowIndex As Integer
        Dim sTableSetTable As String
        Dim oCellSetRows() As DataRow
        Dim oCellSetsRow As DataRow
        Dim oCellData As Object
        Dim strFileName As String
        Dim iCellFixRecordRow, iPageStartRow, iStyleRow, iCurSheet, iCurRow, iCurCol As Integer
        Dim iSheetDataRowCount, iFillRowCount, iRemainRows, iAddRows As Integer
        Dim bPageBreak As Boolean
        Dim sCellItem, sPrevItem As String
        Dim iBottomTitleTopRow, iBottomTitleBottomRow As Integer
        Try
            ' The per-source arrays capture sheet number, table number, BZDHS and layout type from
            ' table 1 before data is fetched once for all sources.
            iSheetSQLCount = dsSheetSet.Tables(1).Rows.Count
            ReDim sheetSQLs(iSheetSQLCount - 1)
            ReDim sheetSQLTypes(iSheetSQLCount - 1)
            ReDim sheetIndexes(iSheetSQLCount - 1)
            ReDim tableIndexes(iSheetSQLCount - 1)
            ReDim moreCounts(iSheetSQLCount - 1)
            bMultiPageFill = False
            iMoreDataIndex = -1
            For iRowLoop As Integer = 0 To iSheetSQLCount - 1
                oSheetSetRows = dsSheetSet.Tables(1).Rows(iRowLoop)
                sheetSQLs(iRowLoop) = clsString.Replace(oSheetSetRows.Item("BSQL").ToString, vbCrLf, " ")
                sheetSQLTypes(iRowLoop) = CInt(oSheetSetRows.Item("BLX"))

                If oSheetSetRows.Table.Columns.Contains("DYTC") Then
                    bMultiPageFill = CBool(oSheetSetRows.Item("DYTC"))
                Else
                    bMultiPageFill = False
                End If
                If bMultiPageFill Then iMoreDataIndex = iRowLoop

                sheetIndexes(iRowLoop) = CInt(oSheetSetRows.Item("BYXH").ToString)
                tableIndexes(iRowLoop) = CInt(oSheetSetRows.Item("BXH").ToString())
                ' BZDHS is converted with CInt from its text, so every source row needs a numeric
                ' value here, or the catch block reports the fill as failed.
                moreCounts(iRowLoop) = CInt(oSheetSetRows.Item("BZDHS").ToString())
                oSheetSetRows = Nothing
            Next

            sheetData = GetDataBySQLs(sheetSQLs, sheetSQLTypes)
            If sheetData Is Nothing Then Return False
            iLastRowIndex = GetRows()

            For iRowLoop As Integer = 0 To iSheetSQLCount - 1
                sTableSetTable = String.Format("BYXH={0} and BXH='{1}'", sheetIndexes(iRowLoop), tableIndexes(iRowLoop))

                ' Makes the source's sheet current before writing it, so InsertRow reads its
                ' column count from that sheet.
                m_myCell.SetCurSheet(sheetIndexes(iRowLoop))

                oCellSetRows = m_dsSet.Tables(2).Select(sTableSetTable)
                If Not oCellSetRows Is Nothing AndAlso oCellSetRows.Length > 0 Then
                    Select Case sheetSQLTypes(iRowLoop)
                        Case 0
                            '对应的数据为空时不处理
                            If sheetData.Tables(iRowLoop).Rows.Count > 0 Then
                                For iDrLoop As Integer = 0 To oCellSetRows.Length - 1
                                    oCellSetsRow = oCellSetRows(iDrLoop)
                                    oCellData = sheetData.Tables(iRowLoop).Rows(0).Item(oCellSetsRow.Item("BZDM"))
                                    ' Same image handling as FillOneData: a binary value becomes a
                                    ' temp image file that is placed in the cell.
                                    If TypeOf oCellData Is Byte() Then
                                        Try
                                            strFileName = My.Computer.FileSystem.GetTempFileName
                                            FileLib.WriteFile(CType(oCellData, Byte()), strFileName)
                                            m_myCell.SetCellImage(CInt(oCellSetsRow.Item("LH").ToString()), _
                                            CInt(oCellSetsRow.Item("HH").ToString()), _
                                            sheetIndexes(iRowLoop), _
                                            m_myCell.AddImage(strFileName), 0, 2, 2)
                                        Catch ex As Exception
                                            m_strLastError = String.Format("填充图片数据出现异常!" & vbCrLf & "{0}", ex.ToString)
                                            Return False
                                        End Try
                                    Else
                                        SetCellValue(sheetIndexes(iRowLoop), _
                                        0, CInt(oCellSetsRow.Item("LH").ToString()), _
                                        CInt(oCellSetsRow.Item("HH").ToString()), oCellData.ToString())
                                    End If
                                    oCellSetsRow = Nothing
                                Next
                            End If

                        Case 1, 2, 3
                            ' BZDHS is the number of rows per page. The first mapped cell's row is
                            ' both the first data row and, for now, the style row.
                            iCellFixRecordRow = moreCounts(iRowLoop)
                            iPageStartRow = CInt(oCellSetRows(0).Item("HH").ToString())
                            iStyleRow = iPageStartRow
                            iCurSheet = sheetIndexes(iRowLoop)
                            iCurRow = CInt(oCellSetRows(0).Item("HH").ToString())
                            iSheetDataRowCount = sheetData.Tables(iRowLoop).Rows.Count
                            '插入数据行并设置分页符
                            For iDataRowLoop As Integer = 0 To iSheetDataRowCount - 1
                                Select Case sheetSQLTypes(iRowLoop)
                                    Case 1, 3
                                        ' Types 1 and 3 insert a row for every record but the
                                        ' last, because the template row holds one. Type 2 inserts
                                        ' nothing and writes into existing rows.
                                        If iDataRowLoop < iSheetDataRowCount - 1 Then InsertRow(iCurRow, iCurSheet)
                                    Case 2
                                End Select
                                ' With a per-page count, a page break goes at each row where the
                                ' page reaches that many rows, and the page start moves on.
                                ' Example: start 5 with count 10 gives breaks at rows 15 and 25.
                                If iCellFixRecordRow > 0 Then
                                    bPageBreak = iCurRow - iPageStartRow >= iCellFixRecordRow
                                    If bPageBreak Then
                                        m_myCell.SetRowPageBreak(iCurRow, 1)
                                        iPageStartRow += iCellFixRecordRow
                                    End If
                                Else
                                    bPageBreak = m_myCell.IsRowPageBreak(iCurRow) = 1
                                End If
                                iCurRow += 1
                            Next

                            iFillRowCount = iSheetDataRowCount
                            Select Case sheetSQLTypes(iRowLoop)
                                Case 1, 2
                                    ' Types 1 and 2 take their style from the last row reached.
                                    ' Type 3 first pads to a full page and takes the style from
                                    ' below the padding. Example: 23 records with 10 per page add
                                    ' 7 rows, for 30 filled rows.
                                    iStyleRow = iCurRow - 1
                                Case 3
                                    iRemainRows = iSheetDataRowCount Mod iCellFixRecordRow
                                    iAddRows = 0
                                    If iRemainRows <> 0 Then
                                        iAddRows = iCellFixRecordRow - iRemainRows
                                        InsertRow(iCurRow - 1, iAddRows, iCurSheet)
                                        iFillRowCount += iAddRows
                                    End If
                                    iStyleRow = iCurRow + iAddRows - 1
                            End Select

                            m_myCell.PrintGetBottomTitle(iBottomTitleTopRow, iBottomTitleBottomRow)
                            ' The bottom print title moves down by the filled row count minus one,
                            ' the same rule HorizontalFillMoreData uses.
                            If iBottomTitleTopRow <> 0 AndAlso iBottomTitleBottomRow <> 0 AndAlso iBottomTitleTopRow <> iLastRowIndex AndAlso iBottomTitleBottomRow <> iLastRowIndex Then
                                iBottomTitleTopRow = iBottomTitleTopRow + (iFillRowCount - 1)
                                iBottomTitleBottomRow = iBottomTitleBottomRow + (iFillRowCount - 1)
                                m_myCell.PrintSetBottomTitle(iBottomTitleTopRow, iBottomTitleBottomRow)
                            End If

                            '每行赋予样式和数据
                            For iRecordLoop As Integer = 0 To iFillRowCount - 1
                                ' Every record row gets each mapped column's format copied from
                                ' the style row before its value is written. Rows past the record
                                ' count are styled only.
                                iCurRow = CInt(CDbl(oCellSetRows(0).Item("HH").ToString()) + iRecordLoop)
                                For iCellLoop As Integer = 0 To oCellSetRows.Length - 1
                                    oCellSetsRow = oCellSetRows(iCellLoop)
                                    iCurCol = CInt(oCellSetsRow.Item("LH").ToString())
                                    m_myCell.SetCellFontSize(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellFontSize(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellFontStyle(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellFontStyle(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellAlign(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellAlign(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellFont(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellFont(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellTextStyle(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellTextStyle(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellTextOrientation(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellTextOrientation(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetRowHeight(1, m_myCell.GetRowHeight(1, iStyleRow, iCurSheet), iCurRow, iCurSheet)
                                    '公式设置待定，因为存在相对位置
                                    m_myCell.SetFormula(iCurCol, iCurRow, iCurSheet, m_myCell.GetFormula(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellNumType(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellNumType(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellDigital(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellDigital(iCurCol, iStyleRow, iCurSheet))
                                    m_myCell.SetCellHideZero(iCurCol, iCurRow, iCurSheet, m_myCell.GetCellHideZero(iCurCol, iStyleRow, iCurSheet))

                                    '数据赋值(没有数据的时候不赋值)
                                    If iRecordLoop < iSheetDataRowCount Then
                                        sCellItem = sheetData.Tables(iRowLoop).Rows(iRecordLoop).Item(oCellSetsRow.Item("BZDM").ToString()).ToString()
                                        SetCellValue(iCurSheet, 0, iCurCol, iCurRow, sCellItem)
                                        ' XTZHB merging works as in SetGridRowValue: equal
                                        ' consecutive values extend the merge block that holds the
                                        ' cell above.
                                        If iRecordLoop > 0 AndAlso oCellSetsRow.Table.Columns.Contains("XTZHB") Then
                                            If CBool(oCellSetsRow.Item("XTZHB")) Then
                                                sPrevItem = sheetData.Tables(iRowLoop).Rows(iRecordLoop - 1).Item(oCellSetsRow.Item("BZDM").ToString()).ToString()
                                                If sPrevItem = sCellItem Then
                                                    Dim iMergedFirstCol As Integer = 0
                                                    Dim iMergedLastCol As Integer = 0
                                                    Dim iMergedFirstRow As Integer = 0
                                                    Dim iMergedLastRow As Integer = 0
                                                    m_myCell.GetMergeRange(iCurCol, iCurRow - 1, iMergedFirstCol, iMergedFirstRow, iMergedLastCol, iMergedLastRow)
                                                    m_myCell.MergeCells(iMergedFirstCol, iMergedFirstRow, iMergedLastCol, iCurRow)
                                                End If
                                            End If
                                        End If
                                    End If
                                    oCellSetsRow = Nothing
                                Next
                            Next
                    End Select
                End If
            Next

            ' Recalculates formulas once all sources have been written.
            m_myCell.CalculateAll()
            m_myCell.Refresh()

            Return True

        Catch ex As Exception
            m_strLastError = String.Format("填充表页数据出现异常!" & vbCrLf & "{0}", ex.ToString)
            Return False
        End Try
    End Function

    '填充指定表页数据
    Public Function FillSheetData(ByVal iSheetIndex As Integer) As Boolean
        Dim odsSheetSet As DataSet

        ' Works on a copy of the configuration, so the live m_dsSet is not changed. Rows of tables
        ' 1 and 2 go through DeleteFilterRow with the filter BYXH equal to the sheet before
        ' filling.
        Dim sFilter As String = String.Format("BYXH={0}", iSheetIndex)
        odsSheetSet = m_dsSet.Copy
        Dim dtTable As DataTable = odsSheetSet.Tables(1)
        clsDataSource.DeleteFilterRow(dtTable, sFilter, True)
        dtTable = odsSheetSet.Tables(2)
        clsDataSource.DeleteFilterRow(dtTable, sFilter, True)

        Return FillSheetData(odsSheetSet)
    End Function
#End Region

#End Region

#Region "SQL数据处理"

    '按照表页SQL数据取数据
    Private Function GetDataBySQLs(ByVal strSQLs() As String, ByVal iTableTypes() As Integer) As DataSet
        '参数值不独立出来而从m_dsSet中获取
        If m_strCellParamName Is Nothing Then
            SetParamName()
        End If

        Dim odsSheetData As DataSet = Nothing
        ' With m_dsUser set, that data is returned and the SQL is ignored. Otherwise the database
        ' is queried, with parameter substitution only when parameter names exist.
        If m_dsUser Is Nothing Then
            If m_strCellParamName Is Nothing Then
                odsSheetData = DataAccess.MyDataAccess.GetDataFromDB(strSQLs)
            Else
                odsSheetData = GetData(strSQLs, m_strCellParamName, m_objCellParamValue, iTableTypes)
            End If
        Else
            odsSheetData = m_dsUser
        End If
        If odsSheetData Is Nothing Then m_strLastError = "获得数据失败!"

        Return odsSheetData

    End Function


    Public Function FillAllSheetData() As Boolean
        Dim odsSheetSet As DataSet

        ' Fills from a copy of the whole configuration. Parameter values must already be held,
        ' because GetData reads them by parameter position.
        odsSheetSet = m_dsSet.Copy()

        Return FillSheetData(odsSheetSet)
    End Function

    '获取表页SQL数据
    'Parameters: strSQLs   ---  表页所有的SQL语句数组
    '            strParams ---  参数名
    '            objParam  ---  参数值
    '            iType     ---  表类型
    Private Function GetData(ByVal strSQLs() As String, ByVal strParams() As String, ByVal objParam() As Object, _
                             ByVal iType As Integer()) As DataSet

        Dim iSQLCount As Integer = strSQLs.Length
        Dim iParamLength As Integer = strParams.Length
        Dim sParamID As String = ":房屋ID"
        Dim i, j As Integer
        Dim k, m As Integer
        Dim odsGetData As DataSet = Nothing
        Dim iParamIDIndex As Integer
        Dim dstGetData As DataSet = Nothing
        Dim iTableCount As Integer
        Dim arrBuildNumbers() As String = Nothing
        Dim aryNewIDs()() As String     '新房屋ID值的二维数据
        Dim iTempCopyLength As Integer  'id临时值个数
        Dim strTempSQL As String      '拼接后SQL语句
        Dim strMultVal As String      '获取in()的值
        Dim bIsUseMoreSet As Boolean    '判断是否从数据库取多个结果集
        Dim dtCopyTable As DataTable = Nothing
        Dim dtTempTable As DataTable
        Dim drCopyRow As DataRow
        Dim aMultiSQLs() As String
        Try

            '判断参数中是否有房屋ID
            iParamIDIndex = Array.IndexOf(strParams, sParamID) '获取参数的位置
            ' :房屋ID is the one special parameter. Its value is a comma-separated list that
            ' replaces the text (:房屋ID) as a multi-value condition. More than MaxIDs items switch
            ' to batched queries.
            If iParamIDIndex < 0 Then
                bIsUseMoreSet = False
            Else
                '房屋ID值不多于最大个数时不需要分割
                arrBuildNumbers = Split(objParam(iParamIDIndex), ",")
                ' Example: 1500 IDs exceed 900, so batched mode is used. With 900 or fewer, each
                ' SQL runs once.
                If arrBuildNumbers.Length <= MaxIDs Then
                    bIsUseMoreSet = False
                Else
                    bIsUseMoreSet = True
                End If
            End If

            If Not bIsUseMoreSet Then
                For i = 0 To iSQLCount - 1
                    For j = 0 To iParamLength - 1
                        ' Every other parameter is replaced by plain text with single quotes
                        ' doubled. Because replacement is by text, the order of parameter rows
                        ' matters when one name begins with another.
                        If strParams(j) <> String.Empty Then
                            ' For the ID list the pattern includes the surrounding parentheses, so
                            ' the SQL must contain the literal text (:房屋ID).
                            If j = iParamIDIndex Then
                                '是房屋
                                strSQLs(i) = strSQLs(i).Replace("(" & strParams(j) & ")", clsSQL.GetMultiValCond(CType(arrBuildNumbers, Object()), clsSQL.字段类型.字符型))
                            Else
                                '不是房屋
                                strSQLs(i) = strSQLs(i).Replace(strParams(j), Replace(objParam(j), "'", "''"))
                            End If

                        End If
                    Next
                Next
                '普通的一次取数
                Return DataAccess.MyDataAccess.GetDataFromDB(strSQLs)
            End If

            '房屋ID过多时分批取数
            For i = 0 To iSQLCount - 1
                For j = 0 To iParamLength - 1
                    ' In batched mode the other parameters are replaced first, leaving (:房屋ID) in
                    ' place for replacement in each batch.
                    If strParams(j) <> String.Empty AndAlso j <> iParamIDIndex Then
                        '不是房屋也不等于空
                        strSQLs(i) = strSQLs(i).Replace(strParams(j), Replace(objParam(j), "'", "''"))
                    End If
                Next
            Next

            odsGetData = New DataSet
            ' ChangeDime2 splits the ID list into a jagged array, and the length of its first
            ' dimension is the number of batch statements built for each SQL.
            aryNewIDs = clsString.ChangeDime2(arrBuildNumbers, MaxIDs)
            iTempCopyLength = aryNewIDs.GetLength(0) '获取第一维数
            ReDim aMultiSQLs(iTempCopyLength - 1)
            For k = 0 To iSQLCount - 1
                strTempSQL = strSQLs(k)
                ' Only SQL text that still contains the ID parameter runs in batches. Any other
                ' SQL runs once.
                If InStr(strTempSQL, sParamID, CompareMethod.Binary) >= 1 Then

                    For m = 0 To iTempCopyLength - 1
                        strMultVal = clsSQL.GetMultiValCond(CType(aryNewIDs(m), Object()), clsSQL.字段类型.字符型)
                        aMultiSQLs(m) = strTempSQL.Replace("(" & sParamID & ")", strMultVal)
                    Next
                    ' All batch statements for one SQL run together and give one result table per
                    ' batch. The first table's schema becomes the merged table, named Table plus
                    ' the SQL index.
                    dstGetData = DataAccess.MyDataAccess.GetDataFromDB(aMultiSQLs)
                    dtCopyTable = dstGetData.Tables(0).Clone()
                    dtCopyTable.TableName = "Table" & CStr(k)

                    ' For single-value sources (type 0), the first row of every batch is added
                    ' column by column through Obj2Number. Other types append all batch rows.
                    ' Example: batch values 10 and 15 give 25.
                    If iType(k) = 0 Then
                        '单一数据:多个结果集的第一行相加
                        For iTableCount = 0 To dtCopyTable.Columns.Count - 1
                            For Each dtTempTable In dstGetData.Tables
                                If dtTempTable.Rows.Count > 0 Then
                                    If dtCopyTable.Rows.Count = 0 Then
                                        dtCopyTable.Rows.Add(dtCopyTable.NewRow)
                                    End If

                                    ' The first batch with rows fills a DBNull cell, and later
                                    ' batches add to it.
                                    If IsDBNull(dtCopyTable.Rows(0).Item(iTableCount)) Then
                                        dtCopyTable.Rows(0).Item(iTableCount) = _
                                            CommonFun.Obj2Number(dtTempTable.Rows(0).Item(iTableCount))
                                    Else
                                        dtCopyTable.Rows(0).Item(iTableCount) = dtCopyTable.Rows(0).Item(iTableCount) _
                                            + CommonFun.Obj2Number(dtTempTable.Rows(0).Item(iTableCount))
                                    End If

                                End If
                            Next
                        Next

                        dtCopyTable.AcceptChanges()
                        odsGetData.Tables.Add(dtCopyTable.Copy())

                    Else
                        '多记录:合并所有结果集
                        For Each dtTempTable In dstGetData.Tables
                            For Each drCopyRow In dtTempTable.Rows
                                dtCopyTable.ImportRow(drCopyRow)
                            Next
                        Next
                        odsGetData.Tables.Add(dtCopyTable.Copy())
                    End If
                Else
                    ' SQL without the ID parameter runs alone, and its table is renamed so the
                    ' Table-plus-index naming stays consistent.
                    dstGetData = DataAccess.MyDataAccess.GetDataFromDB(New String() {strTempSQL})
                    dstGetData.Tables(0).TableName = "Table" & CStr(k)
                    odsGetData.Tables.Add(dstGetData.Tables(0).Copy())
                End If
            Next

            Return odsGetData

        Catch ex As Exception
            m_strLastError = "从数据库获取数据失败!" & vbCrLf & ex.ToString
            Return Nothing
        Finally
            CommonFun.ClearObj(odsGetData)
            CommonFun.ClearObj(dstGetData)
            CommonFun.ClearObj(dtCopyTable)
        End Try

    End Function
#End Region

#Region "填充单一数据"
    Private Function GetTimBre(ByVal strObj As String) As String
        ' Renders the text as a PDF417 barcode bitmap into one fixed file under My Documents and
        ' returns its path. Every call overwrites that file, so the image is added to the control
        ' right after each call.
        Dim pdf As New Pdf417lib
        pdf.setText(strObj)
        Dim img As Image = pdf.GetBarcodeImage()
        Dim strDir As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RaldaRel", "DalteTia")
        My.Computer.FileSystem.CreateDirectory(strDir)
        Dim strFilePath As String = IO.Path.Combine(strDir, "temptimbre.bmp")
        img.Save(strFilePath, System.Drawing.Imaging.ImageFormat.Bmp)
        img.Dispose()
        Return strFilePath
    End Function

    Public Sub SetCellValue(ByVal iSheet As Integer, _
                                ByVal iDataType As Integer, _
                                ByVal iCol As Integer, _
                                ByVal iRow As Integer, _
                                ByVal obj As Object)
        Dim iTextStyle As Integer
        ' ToString is called first, so Nothing raises an exception. Values taken from data rows
        ' arrive as DBNull when missing, and DBNull becomes an empty string.
        Dim sCellValue As String = obj.ToString()
        ' Empty values are skipped when ReplaceWhenEmpty is off, so the cell keeps its previous
        ' content.
        If String.IsNullOrEmpty(sCellValue) AndAlso Not m_bReplaceWhenEmpty Then Exit Sub

        ' A value starting with [bar] in any case becomes a barcode image of the text after the
        ' prefix. [img] followed by an existing file path places that picture. An [img] value
        ' whose file is missing falls through and is written as text.
        If sCellValue.ToLower.IndexOf("[bar]") = 0 Then
            Dim strImgFilePath As String
            strImgFilePath = GetTimBre(sCellValue.Substring(5))
            m_myCell.SetCellImage(iCol, iRow, iSheet, m_myCell.AddImage(strImgFilePath), 0, 2, 2)
        ElseIf sCellValue.ToLower.IndexOf("[img]") = 0 AndAlso System.IO.File.Exists(sCellValue.Substring(5)) Then
            m_myCell.SetCellImage(iCol, iRow, iSheet, m_myCell.AddImage(sCellValue.Substring(5)), 0, 2, 2)
        Else
            Dim iNumType As Integer
            Dim iSpecial As Integer
            Dim sFormulaStr As String
            ' Otherwise the cell's number type decides how the value is stored. Type 1 goes
            ' through D with Obj2Dbl, types 3 and 4 go through SetCellDateTime and then get their
            ' date or time style back, and type 8 becomes a Format formula. Every other type goes
            ' through S as text.
            iNumType = m_myCell.GetCellNumType(iCol, iRow, iSheet)
            Select Case iNumType
                Case 0
                    m_myCell.S(iCol, iRow, iSheet, obj.ToString())

                Case 1
                    m_myCell.D(iCol, iRow, iSheet, CommonFun.Obj2Dbl(obj))

                Case 2
                    m_myCell.S(iCol, iRow, iSheet, obj.ToString())

                Case 3
                    Dim iDateStyle As Integer
                    iDateStyle = m_myCell.GetCellDateStyle(iCol, iRow, iSheet)
                    ' When SetCellDateTime returns False, the cell is switched to number type 0
                    ' and the text is stored through S instead.
                    If Not m_myCell.SetCellDateTime(iCol, iRow, iSheet, obj.ToString()) Then
                        m_myCell.SetCellNumType(iCol, iRow, iSheet, 0)
                        m_myCell.S(iCol, iRow, iSheet, obj.ToString())
                    End If

                    m_myCell.SetCellDateStyle(iCol, iRow, iSheet, iDateStyle)

                Case 4
                    Dim iTimeStyle As Integer
                    iTimeStyle = m_myCell.GetCellTimeStyle(iCol, iRow, iSheet)
                    If Not m_myCell.SetCellDateTime(iCol, iRow, iSheet, obj.ToString()) Then
                        m_myCell.SetCellNumType(iCol, iRow, iSheet, 0)
                        m_myCell.S(iCol, iRow, iSheet, obj.ToString())
                    End If

                    m_myCell.SetCellTimeStyle(iCol, iRow, iSheet, iTimeStyle)
                Case 5
                    m_myCell.S(iCol, iRow, iSheet, obj.ToString())

                Case 6
                    m_myCell.S(iCol, iRow, iSheet, obj.ToString())

                Case 7
                    m_myCell.S(iCol, iRow, iSheet, obj.ToString())

                Case 8
                    iSpecial = m_myCell.GetCellSpecial(iCol, iRow, iSheet)


                    ' Example: value 12.5 with special code 2 produces the formula Format(12.5,
                    ' 3).
                    sFormulaStr = "Format(" & CommonFun.Obj2Dbl(obj) & ", " & (iSpecial + 1) & ")"
                    m_myCell.SetFormula(iCol, iRow, iSheet, sFormulaStr)

                Case Else
                    m_myCell.S(iCol, iRow, iSheet, obj.ToString)


            End Select


            '文本换行行高自适应
            iTextStyle = m_myCell.GetCellTextStyle(iCol, iRow, iSheet)
            ' Wrapped text raises the row to the control's best height after the value is written,
            ' but never lowers it.
            If iTextStyle = 2 Then
                Dim iBestRowHeight As Integer
                Dim iSetRowHeight As Integer
                iBestRowHeight = m_myCell.GetRowBestHeight(iRow)
                iSetRowHeight = m_myCell.GetRowHeight(1, iRow, iSheet)
                If iBestRowHeight > iSetRowHeight Then
                    m_myCell.SetRowHeight(1, iBestRowHeight, iRow, iSheet)
                End If
            End If
        End If

    End Sub

#End Region

#Region "插入行列"
    Private Function InsertRow(ByVal iRow As Integer, ByVal iCount As Integer, ByVal iSheet As Integer) As Integer
        ' Repeats the single-row insert, passing each returned row into the next call, and returns
        ' the last one.
        Dim bLastRow As Integer = iRow
        For iLoop As Integer = 0 To iCount - 1
            bLastRow = InsertRow(bLastRow, iSheet)
        Next
        Return bLastRow
    End Function
    '更新插入单行
    Private Function InsertRow(ByVal iRow As Integer, ByVal iSheet As Integer) As Integer
        Dim iLastColIndex, iRowSpan As Integer
        Dim iMergedFirstColIndex, iMergedFirstRowIndex, iMergedLastColIndex, iMergedLastRowIndex As Integer
        Dim iInsRow As Integer = -1
        Dim iCurCol As Integer
        ' Inserts, directly above iRow, as many rows as the merged height of the block at column
        ' 0. It then walks the moved template row block by block and rebuilds each one-row merge
        ' in the new rows. Returns the last row of the final block checked, which is the
        ' template's new position.
        iRowSpan = GetRowSpan(iRow, 0, iSheet)
        iLastColIndex = GetCols()
        m_myCell.InsertRow(iRow, iRowSpan, iSheet)
        iCurCol = 0
        ' Blocks are visited left to right by jumping past each block's last column. Example:
        ' template row 5 with columns 2 and 3 merged gives a new merge of columns 2 and 3 in row
        ' 5, and the template is now at row 6.
        While iCurCol < iLastColIndex
            m_myCell.GetMergeRange(iCurCol, iRow + iRowSpan, iMergedFirstColIndex, iMergedFirstRowIndex, iMergedLastColIndex, iMergedLastRowIndex)
            If iMergedLastRowIndex = iMergedFirstRowIndex Then
                m_myCell.MergeCells(iMergedFirstColIndex, iMergedFirstRowIndex - iRowSpan, iMergedLastColIndex, iMergedLastRowIndex - iRowSpan)
            End If
            iCurCol = iMergedLastColIndex + 1
        End While
        Return iMergedLastRowIndex
    End Function

    '获取行合并数
    Private Function GetRowSpan(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iSheet As Integer) As Integer
        Dim first_col, first_row, last_col, last_row As Integer
        ' The merged height of the block holding the cell, 1 for an unmerged cell. The control
        ' takes the column before the row.
        m_myCell.GetMergeRange(iCol, iRow, first_col, first_row, last_col, last_row)
        Return last_row - first_row + 1
    End Function

    '获取列合并数
    Private Function GetColSpan(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iSheet As Integer) As Integer
        Dim first_col, last_col, tmpCol, tmpRow As Integer
        ' Only the column bounds are used, and the row outputs are discarded.
        m_myCell.GetMergeRange(iCol, iRow, first_col, tmpRow, last_col, tmpCol)
        Return last_col - first_col + 1
    End Function


#End Region


#Region "属性"
    Public WriteOnly Property UserDataSet() As DataSet
        Set(ByVal odsValue As DataSet)
            m_dsUser = odsValue
        End Set
    End Property

    Public WriteOnly Property UserDataView() As DataView
        Set(ByVal odvValue As DataView)
            Dim odsValue As DataSet
            Dim strFilter As String
            ' Copies the view's whole DataSet and runs DeleteFilterRow with the view filter
            ' negated, so a filter Age > 30 becomes not (Age > 30). With an empty filter the copy
            ' is used as it is.
            odsValue = odvValue.Table.DataSet.Copy
            strFilter = odvValue.RowFilter
            If Not String.IsNullOrEmpty(strFilter) Then
                clsDataSource.DeleteFilterRow(odsValue, String.Format("not ({0})", strFilter), True)
            End If
            m_dsUser = odsValue
        End Set
    End Property

#End Region

#Region "创建新配置表"
#Region "产生用户表的Schema数据表"
    Public Function CreateCellAndConfig(ByVal strFileName As String, ByVal dsUserData As DataSet) As DataSet
        Dim oColumn As DataColumn
        Dim oRow As DataRow
        Dim dsConfig As DataSet
        Dim iSheet, iCellCol, iTempCol, iTempTable As Integer
        Dim iStartRecordRow, iStartRecordCol, iCellSumRow, iCellDataRow As Integer
        Dim oColumnNames As List(Of String)
        Dim strFieldName As String
        Dim iColumnCount As Integer
        Try
            ' Builds a one-sheet report from the first table's columns. Header names go in row 4,
            ' row 5 is the data template and row 6 holds 合计. A matching configuration is then
            ' created with one type 1 source and one cell mapping per field in row 5.
            iSheet = 0      '只有一个表页
            iColumnCount = dsUserData.Tables(0).Columns.Count
            oColumn = Nothing
            strFieldName = String.Empty

            ' Every existing row and column is deleted first, then 7 rows and one column per field
            ' are inserted, so the layout does not depend on the previous content.
            m_myCell.DeleteRow(1, m_myCell.GetRows(iSheet), iSheet)
            m_myCell.DeleteCol(1, m_myCell.GetCols(iSheet), iSheet)
            m_myCell.InsertRow(1, 7, iSheet)
            m_myCell.InsertCol(1, iColumnCount, iSheet)

            iStartRecordRow = 4
            iCellDataRow = 5        '增加一行用于设置汇总信息
            iCellSumRow = 6
            iStartRecordCol = 1
            iTempTable = 1
            iCellCol = 0
            oColumnNames = New List(Of String)
            For iTempCol = 0 To iColumnCount - 1
                oColumn = dsUserData.Tables(0).Columns(iTempCol)
                strFieldName = oColumn.ColumnName
                ' Each field becomes "name as name" in the generated select list.
                oColumnNames.Add(String.Format("{0} as {0}", strFieldName))
                iCellCol = iStartRecordCol + iTempCol
                m_myCell.S(iCellCol, iStartRecordRow, iSheet, strFieldName)
                ' Alignment sums from 对齐方式: 36 = 4 + 32 centres headers both ways. Numeric data
                ' cells get 34 (2 + 32), other data cells get 33 (1 + 32), and the total label
                ' gets 40 (8 + 32).
                m_myCell.SetCellAlign(iCellCol, iStartRecordRow, iSheet, 36)
                If oColumn.DataType Is GetType(Decimal) OrElse oColumn.DataType Is GetType(Double) OrElse oColumn.DataType Is GetType(Single) Then
                    m_myCell.SetCellAlign(iCellCol, iCellDataRow, iSheet, 34)
                Else
                    m_myCell.SetCellAlign(iCellCol, iCellDataRow, iSheet, 33)
                End If

            Next
            m_myCell.S(iStartRecordCol, iCellSumRow, iSheet, "合计")
            m_myCell.SetCellAlign(iStartRecordCol, iCellSumRow, iSheet, 40)

            ' Grid lines of line type 2 are drawn over the header and template rows, from the
            ' first field column to one past the last.
            m_myCell.DrawGridLine(iStartRecordCol, iStartRecordRow, iStartRecordCol + iColumnCount, iCellDataRow, 0, 2, -1)

            ' The control is given rows 1 to 4 as the print top title and the field columns as the
            ' left title.
            m_myCell.PrintSetTopTitle(iTempTable, iStartRecordRow)
            m_myCell.PrintSetLeftTitle(iStartRecordCol, iStartRecordCol + iColumnCount)

            '先保存
            m_myCell.SaveFile(strFileName, 0)

            iTempTable = 1
            dsConfig = CreateNewSetXML()
            oRow = Nothing
            With dsConfig.Tables(1)
                oRow = .NewRow
                With oRow
                    .Item("BYXH") = iSheet
                    .Item("BXH") = iTempTable
                    .Item("BMC") = "数据表"
                    ' The single source is type 1, so rows grow with each record, with 20 rows per
                    ' page. Its SQL selects every field by name.
                    .Item("BSQL") = String.Format("select {0} from dual", String.Join(",", oColumnNames.ToArray))
                    .Item("BLX") = 1
                    .Item("BZDHS") = 20
                End With
                .Rows.Add(oRow)
            End With
            With dsConfig.Tables(2)
                For iTempCol = 0 To iColumnCount - 1
                    iCellCol = iStartRecordCol + iTempCol
                    oRow = .NewRow

                    oColumn = dsUserData.Tables(0).Columns(iTempCol)
                    strFieldName = oColumn.ColumnName
                    With oRow
                        .Item("BYXH") = iSheet
                        ' Every mapping points at row 5, the data template, with one column per
                        ' field starting at column 1, all under sheet 0 and table 1.
                        .Item("HH") = iCellDataRow
                        .Item("LH") = iCellCol
                        .Item("BXH") = iTempTable
                        .Item("BZDM") = strFieldName
                    End With
                    .Rows.Add(oRow)
                Next
            End With

            ' The new configuration is accepted so it has no pending changes, and it is returned
            ' rather than stored in m_dsSet. A caller can pass it in through ConfigData.
            dsConfig.AcceptChanges()
            Return dsConfig

        Catch ex As Exception
            m_sLastError.Type = 消息类型.严重错误
            m_sLastError.Message = "创建用户数据表单出现异常!"
            m_sLastError.DetailMsg = ex
            Return Nothing

        End Try


    End Function


#End Region


#End Region

End Class
