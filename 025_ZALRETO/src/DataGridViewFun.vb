' Adds a right-click menu, clipboard copy and paste, detail editing and tooltips to a DataGridView
' whose DataSource is a DataView. The constructor hooks the grid's MouseUp, DataError and tooltip
' events. A right click on a row header or a column header stores the source DataView, its
' DataTable and the hit row and column in fields, then builds a context menu. The private menu
' handlers read those fields, so they depend on that right click having happened first. The shared
' helpers map grid rows back to DataRows through the same DataView.
Imports DalteTia.MessageShow
Imports DalteTia.MessageShow.MsgStyle
Imports UICommon.CtrlFun
Public Class DataGridViewFun
    Private m_dgv As DataGridView
    Private m_dvSrc As DataView
    Private m_dtSrc As DataTable
    ''' <summary>
    ''' After a row-header click the row field holds a DataTable position, not a grid or view index;
    ''' the column field is the grid column that was clicked.
    ''' </summary>
    Private m_iCurRowIndex, m_iCurColIndex As Integer
    ''' <summary>
    ''' Read only by DataGridViewDoubleClick; False turns off opening the detail form on double
    ''' click.
    ''' </summary>
    Private m_bDoubleClickModify As Boolean = True '双击修改
    Private m_bStlyeSaveFile As Boolean = True
    ''' <summary>
    ''' Keeps the latest context menu so the next right click can dispose it before building a new
    ''' one.
    ''' </summary>
    Private m_cms As ContextMenuStrip

    ''' <summary>
    ''' Custom clipboard format name shared by CopyData and PasteData, so pasting only accepts data
    ''' that CopyData wrote.
    ''' </summary>
    Private Const DataGridDataFormat As String = "DataGridDataFormat"

    ''' <summary>
    ''' DataGridViewDoubleClick is not attached here; a caller must hook it to the grid's
    ''' DoubleClick event for double-click editing to work.
    ''' </summary>
    Public Sub New(ByRef dgv As DataGridView)
        m_dgv = dgv
        RemoveHandler dgv.MouseUp, AddressOf DataGridViewMouseUp
        AddHandler dgv.MouseUp, AddressOf DataGridViewMouseUp
        RemoveHandler dgv.DataError, AddressOf DataError
        AddHandler dgv.DataError, AddressOf DataError
        RemoveHandler dgv.CellToolTipTextNeeded, AddressOf DataGridViewOnCellToolTipTextNeeded
        AddHandler dgv.CellToolTipTextNeeded, AddressOf DataGridViewOnCellToolTipTextNeeded
    End Sub

    Public WriteOnly Property DoublicClickModify() As Boolean
        Set(ByVal bVal As Boolean)
            m_bDoubleClickModify = bVal
        End Set
    End Property

    Public WriteOnly Property StyleSaveFile() As Boolean
        Set(ByVal bVal As Boolean)
            m_bStlyeSaveFile = bVal
        End Set
    End Property

    Public Sub DataGridViewMouseUp(ByVal sender As System.Object, ByVal e As MouseEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' Only right clicks open a menu. The DataView and DataTable are fetched on each click, so
        ' the menu handlers use whatever source is bound at that moment.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Return
        m_dvSrc = CType(dgv.DataSource, DataView)
        m_dtSrc = m_dvSrc.Table

        Dim ht As System.Windows.Forms.DataGridView.HitTestInfo
        ht = dgv.HitTest(e.X, e.Y)

        m_iCurRowIndex = ht.RowIndex
        m_iCurColIndex = ht.ColumnIndex
        ' Each menu action needs both the DataView permission and a grid that is not read-only.
        Dim bEdit As Boolean = m_dvSrc.AllowEdit AndAlso Not m_dgv.ReadOnly
        Dim bAddRow As Boolean = m_dvSrc.AllowNew AndAlso Not m_dgv.ReadOnly
        Dim bDelete As Boolean = m_dvSrc.AllowDelete AndAlso Not m_dgv.ReadOnly
        Select Case ht.Type
            Case DataGridViewHitTestType.RowHeader
                If m_iCurRowIndex < 0 Then Return
                Dim drsrc As DataRow = Nothing
                Dim iCount As Integer = m_dvSrc.Count
                If iCount > 0 Then
                    ' Maps the clicked view index to the row's position in the DataTable, because
                    ' inserts use table positions. For example, in a sorted view, view row 2 may
                    ' be table row 5; inserting after it then uses position 6. A click past the
                    ' last view row, such as on the new row, uses the view count. An empty view
                    ' shows no menu.
                    If m_iCurRowIndex < iCount Then
                        drsrc = m_dvSrc.Item(m_iCurRowIndex).Row
                        m_iCurRowIndex = m_dtSrc.Rows.IndexOf(drsrc)
                        If m_iCurRowIndex < 0 Then m_iCurRowIndex = 0
                    Else
                        m_iCurRowIndex = iCount
                    End If
                Else
                    Return
                End If
                If m_cms IsNot Nothing Then m_cms.Dispose()
                Dim cms As New ContextMenuStrip
                m_cms = cms
                Dim item As ToolStripItem = Nothing
                item = New ToolStripMenuItem("在前面插入", Nothing, AddressOf InsertBefore)
                item.Enabled = bAddRow
                cms.Items.Add(item)
                item = New ToolStripMenuItem("在后面插入", Nothing, AddressOf InsertAfter)
                item.Enabled = bAddRow
                cms.Items.Add(item)
                item = New ToolStripMenuItem("删除(&D)", Nothing, AddressOf Delete)
                item.Enabled = bDelete
                cms.Items.Add(item)
                item = New ToolStripSeparator
                cms.Items.Add(item)
                item = New ToolStripMenuItem("全选(&A)", Nothing, AddressOf SelectAll)
                cms.Items.Add(item)
                item = New ToolStripMenuItem("复制(&C)", Nothing, AddressOf CopyData)
                item.Enabled = True
                cms.Items.Add(item)
                item = New ToolStripMenuItem("粘贴(&V)", Nothing, AddressOf PasteData)
                item.Enabled = bEdit
                cms.Items.Add(item)
                item = New ToolStripSeparator
                cms.Items.Add(item)
                item = New ToolStripMenuItem("详细信息(&D)...", Nothing, AddressOf DetailModify)
                item.Enabled = True
                cms.Items.Add(item)
                cms.Show(m_dgv, New Point(e.X, e.Y))
            Case DataGridViewHitTestType.ColumnHeader
                If m_iCurColIndex < 0 Then Return
                ' The column-header menu offers batch replace for the clicked column, plus a
                ' developer info item that is shown only when IsDeveloper is set.
                If m_cms IsNot Nothing Then m_cms.Dispose()
                Dim cms As New ContextMenuStrip
                m_cms = cms
                Dim item As ToolStripItem = Nothing
                item = New ToolStripMenuItem("批替代(&B)...", Nothing, AddressOf BatchReplace)
                item.Enabled = bEdit
                cms.Items.Add(item)
                item = New ToolStripMenuItem("批替代选中行(&S)...", Nothing, AddressOf BatchReplaceSelectRow)
                item.Enabled = bEdit
                cms.Items.Add(item)
                If ZALRETOCommon.IsDeveloper Then
                    cms.Items.Add("-")
                    item = New ToolStripMenuItem("查看开发信息", Nothing, AddressOf ShowDevInfo)
                    cms.Items.Add(item)
                End If
                cms.Show(m_dgv, New Point(e.X, e.Y))
        End Select
    End Sub

    Public Sub DataGridViewDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If dgv.CurrentRow Is Nothing OrElse dgv.ReadOnly OrElse Not m_bDoubleClickModify Then
            Return
        End If
        ShowDetail(dgv)
    End Sub

    Public Sub DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        ' The grid does not show its default error dialog while this handler is attached; the
        ' error is simply left unhandled unless ThrowException is set.
        If Not e.ThrowException Then
            e.Cancel = False
        End If
    End Sub

    Public Sub DataGridViewOnCellToolTipTextNeeded(ByVal sender As System.Object, ByVal e As DataGridViewCellToolTipTextNeededEventArgs)
        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)
            ' Uses the current mouse position rather than the event's cell indices, so the tip
            ' matches the cell under the pointer.
            Dim CurCellPos As Point = dgv.PointToClient(Control.MousePosition) '鼠标在状态控件上的坐标值
            e.ToolTipText = GetColTipText(dgv, CurCellPos.X, CurCellPos.Y)
        Catch ex As Exception
            e.ToolTipText = String.Empty
        End Try
    End Sub
#Region "private functions"
    '在前面插入
    Private Sub InsertBefore(ByVal sender As Object, ByVal e As EventArgs)
        InsertRow(m_dtSrc.NewRow, m_iCurRowIndex)
    End Sub
    '在后面插入
    Private Sub InsertAfter(ByVal sender As Object, ByVal e As EventArgs)
        InsertRow(m_dtSrc.NewRow, m_iCurRowIndex + 1)
    End Sub
    '删除
    Private Sub Delete(ByVal sender As Object, ByVal e As EventArgs)
        ' Each selected row is deleted through the DataView at the same index as the grid row; the
        ' uncommitted new row is skipped.
        If m_dgv.SelectedRows Is Nothing = False Then
            For Each drv As DataGridViewRow In m_dgv.SelectedRows
                If drv.IsNewRow Then Continue For
                m_dvSrc.Item(drv.Index).Delete()
            Next
        End If
    End Sub

    '批替代
    Private Sub BatchReplace(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The batch replace form receives the grid and the clicked column and works on them
            ' itself; it is disposed after the modal dialog closes.
            Dim frm As New Frm批替代值dgv
            With frm
                .FCDG = m_dgv
                .SelColIndex = m_iCurColIndex
                .ShowDialog()
                .Dispose()
            End With
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    '批替代选中行
    Private Sub BatchReplaceSelectRow(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Replacing on selected rows needs at least one selected row; otherwise the user gets
            ' an information message and nothing opens.
            If m_dgv.SelectedRows.Count < 1 Then
                ShowMsg("请先选中行.", MsgStyle.Information)
                Return
            End If

            Dim frm As New Frm批替代值dgv
            With frm
                .FCDG = m_dgv
                .ReplaceType = Frm批替代值dgv.eReplaceType.SelectedRows
                .SelColIndex = m_iCurColIndex
                .ShowDialog()
                .Dispose()
            End With
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    '详细信息
    Private Sub DetailModify(ByVal sender As Object, ByVal e As EventArgs)
        ShowDetail(m_dgv)
    End Sub
    Private Sub ShowDevInfo(ByVal sender As Object, ByVal e As EventArgs)
        Dim col As DataGridViewColumn = m_dgv.Columns(m_iCurColIndex)
        Dim strMsg As String = ZALRETOCommon.GetCtrlDevInfo(col)
        ShowMsg(strMsg, MsgStyle.Information)
    End Sub

    Private Sub SelectAll(ByVal sender As Object, ByVal e As EventArgs)
        m_dgv.SelectAll()
    End Sub
    '将选择内容复制到剪贴板.
    Private Sub CopyData(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dgvIndex() As Integer = GetSelIndex()
            If dgvIndex Is Nothing OrElse dgvIndex.Length = 0 Then Return
            ' Sorting puts the copied rows in grid order rather than selection order. Each
            ' clipboard row is a string array with one entry per grid column, and empty cells stay
            ' Nothing.
            Array.Sort(dgvIndex)
            Dim iColCount As Integer = m_dgv.ColumnCount
            Dim str(dgvIndex.Length - 1)() As String
            Dim dgvc As DataGridViewCell = Nothing
            For iIndex As Integer = dgvIndex.Length - 1 To 0 Step -1
                Dim arr(iColCount - 1) As String
                str(iIndex) = arr
                For iCol As Integer = 0 To iColCount - 1
                    dgvc = m_dgv.Item(iCol, dgvIndex(iIndex))
                    If dgvc Is Nothing = False AndAlso dgvc.Value Is Nothing = False Then
                        str(iIndex)(iCol) = dgvc.Value.ToString
                    End If
                Next
            Next
            My.Computer.Clipboard.SetData(DataGridDataFormat, str)
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    '剪贴板内容复制到表中.
    Private Sub PasteData(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim data As Object = My.Computer.Clipboard.GetData(DataGridDataFormat)
            ' Returns quietly unless the clipboard holds the jagged string array written by
            ' CopyData.
            If data Is Nothing OrElse Not TypeOf data Is String()() Then Return
            Dim bInsert As Boolean = False
            Dim rowIndex() As Integer = GetSelIndex()
            Dim iRow As Integer = 0
            Dim arr()() As String = CType(data, String()())
            ' The start position is the table position of the view's first row. Each clipboard row
            ' is inserted as a new table row after it; for example, a start of 3 with two copied
            ' rows inserts at 4 and 5.
            Dim iIndex As Integer = m_dtSrc.Rows.IndexOf(m_dvSrc.Item(iRow).Row) '开始行
            Dim strValue As String = String.Empty '每行内容
            Dim cell As DataGridViewCell = Nothing
            Dim iDgvRow As Integer = 0
            If iIndex = -1 Then
                iDgvRow = -1
            Else
                iDgvRow = iIndex
            End If
            For iRow = 0 To arr.GetLength(0) - 1
                iIndex += 1
                iDgvRow += 1
                InsertRow(m_dtSrc.NewRow, iIndex)
                For iCol As Integer = 0 To arr(iRow).Length - 1
                    strValue = arr(iRow)(iCol)
                    cell = m_dgv.Item(iCol, iDgvRow)
                    ' Only editable cells that are still empty receive a value, and an empty
                    ' copied string is stored as DBNull.
                    If cell.ReadOnly = False AndAlso cell Is Nothing = False AndAlso (IsDBNull(cell.Value) OrElse cell.Value Is Nothing) Then
                        cell.Value = IIf(String.IsNullOrEmpty(strValue), DBNull.Value, strValue)
                    End If
                Next
            Next
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    '插入数据行
    Private Sub InsertRow(ByVal dr As DataRow, ByVal index As Integer)
        ' Inserts at a DataTable position; an index greater than the row count makes InsertAt
        ' append.
        m_dtSrc.Rows.InsertAt(dr, index)
    End Sub
    '显示详细修改窗口
    Public Sub ShowDetail(ByRef dgv As DataGridView)
        Dim frm As New Frm数据修改dgv
        With frm
            .BindCtl = dgv
            ' Uses two controls per row when the grid has 8 or more columns, for example 10
            ' columns give 2; otherwise it uses one.
            .RowCtlCount = CInt(IIf(dgv.Columns.Count >= 8, 2, 1))
            ' If the form cannot load, its LastError is shown as a warning instead of the dialog.
            ' The form is disposed in both cases.
            If Not .FrmBeloaded() Then
                ShowMsg(.LastError, MsgStyle.Warning)
            Else
                .ShowDialog()
            End If
            .Dispose()
        End With
    End Sub
    Private Function GetSelIndex() As Integer()
        Dim iCount As Integer = m_dgv.SelectedRows.Count
        ' Returns Nothing, not an empty array, when no row is selected; indices come in selection
        ' order.
        If iCount = 0 Then Return Nothing
        Dim row(iCount - 1) As Integer
        For i As Integer = 0 To iCount - 1
            row(i) = m_dgv.SelectedRows(i).Index
        Next
        Return row
    End Function
#End Region
    '获取提示控件
    Private Function GetColTipText(ByRef dgv As DataGridView, ByVal x As Integer, ByVal y As Integer) As String
        Try
            Dim dgvh As DataGridView.HitTestInfo = dgv.HitTest(x, y)
            Dim iRow As Integer = dgvh.RowIndex
            Dim iCol As Integer = dgvh.ColumnIndex
            Dim strToolTip As String = String.Empty
            ' Over a selected row the tip lists the whole row. Over another cell it shows the cell
            ' text only when that text is wider than the column, that is, when it is cut off. Any
            ' exception yields an empty tip.
            If iRow >= 0 AndAlso iRow < dgv.RowCount AndAlso iCol >= 0 Then
                If dgv.Rows.Item(iRow).Selected Then
                    strToolTip = GetRowContentDes(dgv, iRow)
                Else
                    Dim cellValue As Object = dgv.Rows.Item(iRow).Cells(iCol).Value
                    If Not cellValue Is Nothing Then
                        strToolTip = cellValue.ToString
                    End If
                    If String.IsNullOrEmpty(strToolTip) OrElse GetTextWidth(strToolTip, dgv) <= dgv.Columns.Item(iCol).Width Then
                        strToolTip = String.Empty
                    End If
                End If
            End If
            Return strToolTip
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    '获取选中行
    Private Function GetRowContentDes(ByRef dgv As DataGridView, ByVal iRow As Integer) As String
        Dim str As String = "详细信息:"
        Dim strColName As String = String.Empty
        Dim strHeaderText As String = String.Empty
        Dim strValue As String = String.Empty
        ' iRow is a grid index used as a DataView index. Values are read from the underlying
        ' DataRow through each visible column's DataPropertyName, one "header:value" line per
        ' column.
        Dim r As DataRowView = (CType(dgv.DataSource, DataView))(iRow)
        Dim dr As DataRow = r.Row
        If dgv.Columns.Count > 0 Then
            For Each col As DataGridViewColumn In dgv.Columns
                If col.Visible Then
                    strColName = col.DataPropertyName
                    strHeaderText = col.HeaderText
                    strValue = dr(strColName).ToString
                    str = str & vbCrLf & String.Format("{0}:{1}", strHeaderText, strValue)
                End If
            Next
        End If
        Return str
    End Function

    Public Shared Function GetSelectedRows(ByRef dgv As DataGridView) As DataRow()
        Dim drvsSel As Windows.Forms.DataGridViewSelectedRowCollection = dgv.SelectedRows
        ' Returns Nothing when nothing is selected, but an empty array when only the new row is
        ' selected.
        If drvsSel Is Nothing OrElse drvsSel.Count = 0 Then Return Nothing
        Dim rows As New List(Of DataRow)
        Dim dv As DataView = CType(dgv.DataSource, DataView)
        For Each dgv_drv As DataGridViewRow In drvsSel
            If dgv_drv.IsNewRow Then Continue For
            rows.Add(dv(dgv_drv.Index).Row)
        Next
        Return rows.ToArray
    End Function

    ''' <summary>
    ''' Maps every grid row except the new row to its DataRow through the DataView; an empty grid
    ''' gives Nothing.
    ''' </summary>
    Public Shared Function GetAllRows(ByRef dgv As DataGridView) As DataRow()
        Dim drvs As DataGridViewRowCollection = dgv.Rows
        If drvs Is Nothing OrElse drvs.Count = 0 Then Return Nothing
        Dim rows As New List(Of DataRow)
        Dim dv As DataView = CType(dgv.DataSource, DataView)
        For Each dgv_drv As DataGridViewRow In drvs
            If dgv_drv.IsNewRow Then Continue For
            rows.Add(dv(dgv_drv.Index).Row)
        Next
        Return rows.ToArray
    End Function
End Class
