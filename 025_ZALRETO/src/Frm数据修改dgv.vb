Imports DalteTia

''' <summary>
''' Detail edit form of a DataGridView row (FCDataGridView double-click, DataGridViewFun.ShowDetail):
''' one labelled box a visible bound column, RowCtlCount boxes a line; OK writes the values into the current row.
''' </summary>
Public Class Frm数据修改dgv
    Inherits FCBaseForm

    Private m_dgv As DataGridView
    ''' <summary>
    ''' The default is two fields per line. The setter clamps the value to at least 1, so the
    ''' integer division in the size formula never divides by zero.
    ''' </summary>
    Private m_iRowCtlCount As Integer = 2
    Private m_strLastError As String = String.Empty
    Private m_drv As DataRowView
    ''' <summary>
    ''' Keyed by DataPropertyName. If two visible columns bind the same property, both boxes appear,
    ''' but only the later one is kept here and written back.
    ''' </summary>
    Private ReadOnly m_boxes As New Dictionary(Of String, TextBox)

    Public WriteOnly Property BindCtl() As DataGridView
        Set(ByVal value As DataGridView)
            m_dgv = value
        End Set
    End Property

    Public WriteOnly Property RowCtlCount() As Integer
        Set(ByVal value As Integer)
            m_iRowCtlCount = Math.Max(1, value)
        End Set
    End Property

    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>Builds the fields of the grid's current row; False with LastError when there is none.</summary>
    Public Function FrmBeloaded() As Boolean
        If m_dgv Is Nothing OrElse m_dgv.CurrentRow Is Nothing Then
            m_strLastError = "没有要编辑的行!"
            Return False
        End If
        ' Only rows whose bound item is a DataRowView can be edited. Any other item fails here
        ' with LastError set.
        m_drv = TryCast(m_dgv.CurrentRow.DataBoundItem, DataRowView)
        If m_drv Is Nothing Then
            m_strLastError = "表数据源为空!"
            Return False
        End If
        ' Each field takes two panel columns, a label and its box, so a line holds RowCtlCount
        ' fields.
        Dim pnl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .ColumnCount = m_iRowCtlCount * 2}
        For Each col As DataGridViewColumn In m_dgv.Columns
            ' Hidden columns are skipped, as are unbound ones and those whose property is missing
            ' from the row's table.
            If Not col.Visible OrElse col.DataPropertyName = String.Empty OrElse Not m_drv.Row.Table.Columns.Contains(col.DataPropertyName) Then Continue For
            ' Convert.ToString turns DBNull into empty text. A box is read-only when the grid
            ' column or the data column is, and OKClick skips such boxes.
            Dim txt As New TextBox With {.Width = 150, .Text = Convert.ToString(m_drv(col.DataPropertyName)), _
                                         .ReadOnly = col.ReadOnly OrElse m_drv.Row.Table.Columns(col.DataPropertyName).ReadOnly}
            pnl.Controls.Add(New Label With {.Text = col.HeaderText, .AutoSize = True, .Anchor = AnchorStyles.Left})
            pnl.Controls.Add(txt)
            m_boxes(col.DataPropertyName) = txt
        Next
        ' Because OK carries DialogResult.OK, the form closes after OKClick unless the handler
        ' resets the result.
        Dim btnOK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        bar.Controls.AddRange(New Control() {btnCancel, btnOK})
        AddHandler btnOK.Click, AddressOf OKClick
        Me.Controls.Add(pnl)
        Me.Controls.Add(bar)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Text = "详细信息"
        ' Width is 260 per field plus 40. Height is 32 per line plus 90, capped at 600, and the
        ' panel scrolls beyond that. For example, five boxes at two per line give 5\2+1=3 lines,
        ' so 96+90=186.
        Me.Size = New Size(260 * m_iRowCtlCount + 40, Math.Min(600, 32 * (m_boxes.Count \ m_iRowCtlCount + 1) + 90))
        Me.StartPosition = FormStartPosition.CenterScreen
        Return True
    End Function

    Private Sub OKClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' All writes fall inside one edit, so CancelEdit in the Catch undoes every field
            ' written before the failure.
            m_drv.BeginEdit()
            For Each kv As KeyValuePair(Of String, TextBox) In m_boxes
                If kv.Value.ReadOnly Then Continue For
                ' Empty text in a non-string column is written as DBNull because an empty string
                ' cannot convert to that type. String columns keep the empty string.
                m_drv(kv.Key) = If(kv.Value.Text = String.Empty AndAlso m_drv.Row.Table.Columns(kv.Key).DataType IsNot GetType(String), CObj(DBNull.Value), kv.Value.Text)
            Next
            m_drv.EndEdit()
        Catch ex As Exception
            m_drv.CancelEdit()
            MessageShow.ShowExceptionMsg(ex)
            ' Setting None keeps the form open after the error so the user can correct the values.
            Me.DialogResult = DialogResult.None
        End Try
    End Sub
End Class
