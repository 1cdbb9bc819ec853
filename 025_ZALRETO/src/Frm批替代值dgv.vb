' Provides a dialog that writes one value into a chosen editable column of a DataGridView's bound
' DataView, either for every row or only for the selected rows. The caller sets FCDG, SelColIndex
' and ReplaceType before the form loads. On load, GetComDs lists the visible, non-zero-width,
' writable columns and records each in m_pHashColums. ShowValue then shows a text box or a
' dropdown, seeded from the current row. It also sets m_iCtlType, which GetInputVal reads when OK
' writes the value back.
Imports DalteTia

Public Class Frm批替代值dgv
    Inherits FCBaseForm

    Private m_dgSrc As DataGridView
    Private m_iSelColIndex As Integer
    Private m_dv As DataView
    ''' <summary>
    ''' Index of the grid's current row when the form loaded; ShowValue reads the initial value from
    ''' this row.
    ''' </summary>
    Private m_iSelRowIndex As Integer
    Private m_iCtlType As Integer			'1 文本，2,日期，3，下拉列表
    Private m_iReplaceType As Integer = 1	'取值 1,所有行，2，选中的行
    ''' <summary>
    ''' Maps each listed column's DataPropertyName to its DataGridViewColumn so ShowValue can tell
    ''' whether the column is a combo box column.
    ''' </summary>
    Private m_pHashColums As Hashtable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property FCDG As DataGridView
        Set(ByVal value As DataGridView)
            m_dgSrc = value
            ' Grid row indexes are later used directly as indexes into this view, so the view's
            ' row order must match the grid's.
            m_dv = clsDataSource.GetDesDataSrc(value.DataSource, clsDataSource.数据源.dv)
        End Set
    End Property

    Public WriteOnly Property SelColIndex As Integer
        Set(ByVal value As Integer)
            m_iSelColIndex = value
        End Set
    End Property

    ''' <summary>
    ''' 取值 1,所有行，2，选中的行
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReplaceType() As Integer
        Get
            Return m_iReplaceType
        End Get
        Set(ByVal value As Integer)
            m_iReplaceType = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a two-column table (header text and data property name) that feeds the column picker,
    ''' and fills m_pHashColums as a side effect.
    ''' </summary>
    Private Function GetComDs() As DataSet
        Try
            Dim pDs As New DataSet, pTb As New DataTable
            Dim rowCN As DataColumn = New DataColumn()
            rowCN.ColumnName = "CNWORD"
            rowCN.DataType = GetType(System.String)
            Dim rowDB As DataColumn = New DataColumn()
            rowDB.ColumnName = "DBWORD"
            rowDB.DataType = GetType(System.String)
            pTb.Columns.Add(rowCN)
            pTb.Columns.Add(rowDB)
            pDs.Tables.Add(pTb)
            ' Leaving here returns Nothing, which Beloaded1 reports as failure.
            If m_dgSrc.DataSource Is Nothing OrElse m_dgSrc.Columns.Count <= 0 Then Exit Function
            Dim pNewRow As DataRow
            Dim pCol As DataGridViewColumn = Nothing
            For i As Integer = 0 To m_dgSrc.Columns.Count - 1
                If m_dgSrc.Columns(i).Visible AndAlso m_dgSrc.Columns(i).Width > 0 AndAlso Not m_dgSrc.Columns(i).ReadOnly Then
                    pCol = m_dgSrc.Columns(i)
                    pNewRow = pDs.Tables(0).NewRow()
                    pNewRow.Item("CNWORD") = pCol.HeaderText
                    pNewRow.Item("DBWORD") = pCol.DataPropertyName
                    pDs.Tables(0).Rows.Add(pNewRow)
                    ''保存用于获取列类型的数据
                    m_pHashColums.Add(pCol.DataPropertyName, pCol)
                End If
            Next
            Return pDs
        Catch ex As Exception
            OutputLog(ex.ToString)
            Return Nothing
        End Try
    End Function

    Private Sub Beloaded1()
        ''获取可及列色
        m_pHashColums = New Hashtable
        Dim pDs As DataSet = GetComDs()
        If pDs Is Nothing Then
            MessageShow.ShowMsg("获得设置列数据失败!", MessageShow.MsgStyle.Exclamation)
            Exit Sub
        End If
        ' Requires the grid to have a current row, otherwise CurrentRow is Nothing.
        m_iSelRowIndex = m_dgSrc.CurrentRow.Index
        If m_iReplaceType = 1 Then
            Label2.Text = "提示：您的设置值将替代当前页面的当前列的所有行"
        Else
            Label2.Text = "提示：您的设置值将替代当前页面的当前列的选中行"
        End If
        With Me.ComBoxCol
            .DataSource = pDs.Tables(0).DefaultView
            .ValueMember = "DBWORD"
            .DisplayMember = "CNWORD"
            ' Preselects the column the caller chose; this matches only if that column passed the
            ' filter in GetComDs.
            .SelectedValue = m_dgSrc.Columns(m_iSelColIndex).DataPropertyName
        End With
        ShowValue()
    End Sub

    Private Sub ShowValue()
        Dim pSelText As String = Me.ComBoxCol.GetItemText(Me.ComBoxCol.SelectedItem)
        Me.Text = String.Format("设置列[{0}]值", pSelText)
        Dim pColNme As String = CStr(Me.ComBoxCol.SelectedValue)
        ''初始化
        Dim pColumn As DataGridViewColumn = Nothing
        If m_pHashColums.ContainsKey(pColNme) Then
            pColumn = m_pHashColums.Item(pColNme)
        End If
        ' For example, with m_iSelRowIndex 2 and column "NAME", this shows the NAME value of view
        ' row 2 as the starting value.
        Dim pCurValue As String = m_dv.Item(m_iSelRowIndex).Row.Item(pColNme).ToString
        ''如果不是下拉列表,显示文本输入控件
        If pColumn Is Nothing OrElse Not TypeOf pColumn Is DataGridViewComboBoxColumn Then
            m_iCtlType = 1
            With Me.TxtValue
                .BringToFront()
                .Text = pCurValue
            End With
        Else
            m_iCtlType = 3
            With Me.comboVal
                .BringToFront()
                .DropDownStyle = ComboBoxStyle.DropDownList
                ' Copies the grid column's own list source and member names, so the dropdown
                ' offers the same choices as the cell.
                .DataSource = CType(pColumn, DataGridViewComboBoxColumn).DataSource
                .DisplayMember = CType(pColumn, DataGridViewComboBoxColumn).DisplayMember
                .ValueMember = CType(pColumn, DataGridViewComboBoxColumn).ValueMember
                .SelectedValue = pCurValue
            End With
        End If
    End Sub

    Public Sub GetInputVal()
        Dim pColName As String
        Dim pValue As String = String.Empty
        ''得到设置值
        Select Case m_iCtlType
            Case 1
                pValue = Me.TxtValue.Text
            Case 2
                pValue = Me.txtDateValue.Text
            Case 3
                ' When no item is selected, an empty string is written.
                If Me.comboVal.SelectedValue Is Nothing Then
                    pValue = String.Empty
                Else
                    pValue = Me.comboVal.SelectedValue.ToString
                End If
            Case 4
                pValue = Me.comboVal.Text
        End Select
        pColName = CStr(Me.ComBoxCol.SelectedValue)
        ''得到选择值 rowindex
        If m_iReplaceType = 1 Then
            ' Every row of the view is overwritten, including rows the grid may not show on
            ' screen.
            For i As Integer = 0 To m_dv.Count - 1
                Me.m_dv.Item(i).Row.Item(pColName) = pValue
            Next
        Else
            For Each rowView As DataGridViewRow In m_dgSrc.SelectedRows
                ' Skips the grid's new-row placeholder, which has no matching view row.
                If rowView.IsNewRow Then Continue For
                Dim iIndex As Integer = rowView.Index
                ' The grid row index is used as the view index; see the rule on m_dv.
                Me.m_dv.Item(iIndex).Row.Item(pColName) = pValue
            Next
        End If
    End Sub

    Public Function GetSelColName() As String
        Return Me.ComBoxCol.SelectedValue.ToString
    End Function

    ''' <summary>
    ''' Rebuilds the editor each time the user commits a different column.
    ''' </summary>
    Private Sub ComBoxCol_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxCol.SelectionChangeCommitted
        ShowValue()
    End Sub

    Private Sub Frm批替代值dgv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Beloaded1()
    End Sub

    Private Sub ButOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOK.Click
        ' Writes the values only; closing the dialog is handled elsewhere.
        GetInputVal()
    End Sub
End Class
