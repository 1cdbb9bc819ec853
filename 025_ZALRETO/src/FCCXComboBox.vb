' Binds a drop-down list of query items for one control ID and passes the chosen item on to a
' linked FCCXZComboBox. The items come from an XML file of rows keyed by COMBOID. GetComboStyle
' loads the file or builds an empty five-column table. The private SetComboDataSource keeps the
' ID's rows with SFXS=1, orders them by CXXH and binds them. The three-argument public overload
' first merges a caller's column list into the stored rows, shows a settings dialog, and saves the
' file before binding. CXZCombo must be assigned before any non-empty list is bound, because
' binding calls into it.
Imports DalteTia
Imports System.IO

Public Class FCCXComboBox
    Inherits ComboBox

    Private m_strFileName As String
    Private m_strID As String
    ''' <summary>
    ''' Set only when a SetComboDataSource call returns False, and never cleared on success, so read
    ''' it right after a failure.
    ''' </summary>
    Private m_strLastError As String

    Public ReadOnly Property LastError() As String
        Get
            Return Me.m_strLastError
        End Get
    End Property
    Private WithEvents m_comboCXZ As FCCXZComboBox
    Public WriteOnly Property CXZCombo() As FCCXZComboBox
        Set(ByVal value As FCCXZComboBox)
            Me.m_comboCXZ = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a set whose first table holds the file's contents. If the file does not exist, the
    ''' table is new and empty, with COMBOID, CXXH (sort key), CXZDM (bound value), CXZWM (display
    ''' text) and SFXS (1 means listed), and nothing is written to disk here.
    ''' </summary>
    Private Function GetComboStyle(ByVal strFileName As String) As DataSet
        Dim ds As DataSet = New DataSet()
        If FileLib.IsFileExists(strFileName, FileLib.路径判断条件.绝对路径) Then
            ds.ReadXml(strFileName)
        Else
            FileLib.CreateDirectory(strFileName)
            ds.Tables.Add(New DataTable)
            With ds.Tables(0).Columns
                .Add(New DataColumn("COMBOID", GetType(String)))
                .Add(New DataColumn("CXXH", GetType(Integer)))
                .Add(New DataColumn("CXZDM", GetType(String)))
                .Add(New DataColumn("CXZWM", GetType(String)))
                .Add(New DataColumn("SFXS", GetType(Integer)))
            End With
        End If
        Return ds
    End Function
    ''' <summary>
    ''' Filters the table's default view to this ID's rows with SFXS=1 and sorts it ascending by
    ''' CXXH, so rows with CXXH 2, 0, 1 are listed 0, 1, 2. If no row passes, it sets LastError and
    ''' returns False without touching the current binding.
    ''' </summary>
    Private Function SetComboDataSource(ByVal ds As DataSet, ByVal strID As String) As Boolean
        Dim strFilter As String = String.Format("COMBOID='{0}' and SFXS=1", strID)
        Dim strSort As String = "CXXH asc"

        Dim dv As DataView = ds.Tables(0).DefaultView
        dv.RowFilter = strFilter
        dv.Sort = strSort
        If dv.Count = 0 Then
            Me.m_strLastError = "没有设置数据源!"
            Return False
        End If
        Me.DataSource = Nothing
        Me.DataSource = dv
        Me.DisplayMember = "CXZWM"
        Me.ValueMember = "CXZDM"
        ' DropDownList limits the user to the bound rows, so SelectedValue is one of the listed
        ' CXZDM codes.
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        Dim strCXXM As String
        ' Only a non-empty list is forwarded, and m_comboCXZ must already have been set through
        ' CXZCombo or the call below fails.
        If Me.Items.Count > 0 Then
            ' SelectedValue is the CXZDM of the selected row. It is passed together with strID.
            strCXXM = Me.SelectedValue
            Me.m_comboCXZ.SetComboBoxDataSource(strID, strCXXM)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Remembers the file and ID, loads the file and binds it, writing nothing. A missing file
    ''' therefore gives an empty table and a False result.
    ''' </summary>
    Public Function SetComboDataSource(ByVal strFileName As String, ByVal strID As String) As Boolean
        Me.m_strFileName = strFileName
        Me.m_strID = strID
        Dim ds As DataSet = Me.GetComboStyle(strFileName)
        Return Me.SetComboDataSource(ds, strID)
    End Function
    ''' <summary>
    ''' Syncs the stored items for strID with strColumns, opens the settings dialog, saves the file
    ''' with its schema and binds the result. A null strColumns returns False before the file is
    ''' read.
    ''' </summary>
    Public Function SetComboDataSource(ByVal strFileName As String, ByVal strID As String, ByVal strColumns() As String) As Boolean
        If strColumns Is Nothing Then
            Me.m_strLastError = "查询列为空!"
            Return False
        End If
        Dim ds As DataSet = Me.GetComboStyle(strFileName)
        Dim strFilter As String = String.Format("COMBOID='{0}'", strID)
        Dim strSort As String = "CXXH asc"
        Dim drs() As DataRow = ds.Tables(0).Select(strFilter, strSort)

        ' First use of this ID: one listed row per column, with CXXH equal to its position and
        ' display text equal to the code, so columns A and B become A/0 and B/1.
        If (drs Is Nothing) OrElse (drs.Length = 0) Then
            With ds.Tables(0)
                Dim dr As DataRow
                Dim i As Integer
                For i = 0 To strColumns.Length - 1
                    dr = .NewRow()
                    With dr
                        .Item("COMBOID") = strID
                        .Item("CXXH") = i
                        .Item("CXZDM") = strColumns(i)
                        .Item("CXZWM") = strColumns(i)
                        .Item("SFXS") = 1
                    End With
                    .Rows.Add(dr)
                Next
                .AcceptChanges()
            End With
        Else
            Dim iCount As Integer = strColumns.Length
            Dim strCXZDM As String
            ' Missing columns are numbered upward from what GetColMaxVal returns for CXXH over the
            ' whole table: if it returns 7, two new columns get 8 and 9.
            Dim iSerialNO As Integer = CInt(clsDataSource.GetColMaxVal(ds.Tables(0), "CXXH"))
            For i As Integer = 0 To iCount - 1
                strCXZDM = strColumns(i)
                strFilter = String.Format("COMBOID='{0}' and CXZDM='{1}'", strID, strCXZDM)
                drs = ds.Tables(0).Select(strFilter)
                ' Only codes with no row for this ID are added. Existing rows keep their order,
                ' text and SFXS.
                If drs Is Nothing OrElse drs.Length = 0 Then
                    '插入新项
                    With ds.Tables(0)
                        Dim dr As DataRow = .NewRow()
                        dr("COMBOID") = strID
                        iSerialNO += 1
                        dr("CXXH") = iSerialNO
                        dr("CXZDM") = strCXZDM
                        dr("CXZWM") = strCXZDM
                        dr("SFXS") = 1
                        .Rows.Add(dr)
                    End With
                End If
            Next
            '删除不设置的列
            Dim strFilter1 As String = String.Format("COMBOID='{0}' and CXZDM not in ", strID) + clsSQL.GetMultiValCond(strColumns, clsSQL.字段类型.字符型)
            clsDataSource.DeleteFilterRow(ds.Tables(0), strFilter1, True)
        End If

        ' The dialog is shown modally and disposed before the write below, so the file is saved
        ' only after it closes, whatever its result.
        Dim frmSet As Frm设置查询项 = New Frm设置查询项()
        With frmSet
            .DSStyle = ds
            .CtlID = strID
            .ShowDialog()
            .Dispose()
        End With
        ' WriteSchema stores the column types with the data, so the next ReadXml restores CXXH and
        ' SFXS as integers and the numeric sort and the SFXS=1 filter keep working.
        ds.WriteXml(strFileName, System.Data.XmlWriteMode.WriteSchema)

        Return Me.SetComboDataSource(ds, strID)
    End Function
End Class
