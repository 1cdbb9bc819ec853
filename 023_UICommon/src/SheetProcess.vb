' Lets the user pick an .xls workbook and loads each of its worksheets into a DataSet through the
' Jet OLE DB provider. SelectXlsFile drives the flow: LocalSel.SelectFile picks the file,
' OpenXlsFile calls GetSheetNames and then runs one query per sheet, and AutoFillDataset
' optionally runs last. Failures are written to LastError and surface as a Nothing result. The
' shared LastFileName carries the last chosen workbook across instances as the next dialog
' default.
Imports DalteTia.LogModule
Imports DalteTia
Imports System.Data.OleDb

Public Class SheetProcess
    ''' <summary>
    ''' {0} is filled with the workbook path by String.Format. "Excel 8.0" selects the .xls workbook
    ''' format for Jet.
    ''' </summary>
    Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties=Excel 8.0;"
    Public Shared LastFileName As String

#Region "属性定义"
    Private m_strFileName As String
    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal value As String)
            m_strFileName = value
        End Set
    End Property

    Private m_LastError As YWMessage
    Public Property LastError() As YWMessage
        Get
            Return m_LastError
        End Get
        Set(ByVal value As YWMessage)
            m_LastError = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Reads the provider's table schema filtered to type "TABLE"; each returned TABLE_NAME is a
    ''' sheet name usable in a query. Returns Nothing on any error, after recording it in
    ''' m_LastError. The Finally block closes the connection on both paths.
    ''' </summary>
    Private Function GetSheetNames(ByVal strFileName As String) As String()
        Dim AryTableNames() As String = Nothing
        Dim i As Integer
        Dim DT As DataTable
        Dim mConnection As OleDbConnection = Nothing
        Try
            mConnection = New OleDbConnection(String.Format(strConn, strFileName))
            mConnection.Open()
            DT = mConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New String() {Nothing, Nothing, Nothing, "TABLE"})
            If DT IsNot Nothing Then
                ReDim AryTableNames(DT.Rows.Count - 1)
                For i = 0 To DT.Rows.Count - 1
                    AryTableNames(i) = DT.Rows(i).Item("TABLE_NAME")
                Next
            End If
            Return AryTableNames
        Catch ex As Exception
            m_LastError.Type = 消息类型.错误
            m_LastError.Message = ex.Message
            m_LastError.DetailMsg = ex.ToString
            Return Nothing
        Finally
            If mConnection IsNot Nothing Then
                mConnection.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' An empty DataSet comes back when the sheet names could not be read. A sheet whose query
    ''' fails is skipped silently by the inner Catch, so the result can hold fewer tables than the
    ''' workbook has sheets.
    ''' </summary>
    Private Function OpenXlsFile(ByVal strFileName As String) As DataSet

        Dim ds As New DataSet()
        Dim SheetNames() As String = GetSheetNames(strFileName)
        If SheetNames IsNot Nothing Then

            Try
                For Each sheetName As String In SheetNames
                    Dim newTable As DataTable = New DataTable()
                    Dim connection As OleDbConnection = New OleDbConnection(String.Format(strConn, strFileName))
                    Dim adapter As OleDbDataAdapter = New OleDbDataAdapter("select * from [" + sheetName + "]", connection)
                    Try
                        adapter.Fill(newTable)
                        ' Drops the last character of the provider's name, so "Sheet1$" becomes
                        ' the table name "Sheet1".
                        newTable.TableName = sheetName.Remove(sheetName.Length - 1, 1)
                        ds.Tables.Add(newTable)
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
                m_LastError.Type = 消息类型.错误
                m_LastError.Message = ex.Message
                m_LastError.DetailMsg = ex.ToString
                Return Nothing
            End Try
        End If
        Return ds
    End Function

    Public Function SelectXlsFile(Optional ByVal bFillData As Boolean = False) As DataSet
        ' Passing LastFileName preselects the previous workbook when it still exists. SelectFile
        ' also returns it if the new pick is unusable.
        m_strFileName = LocalSel.SelectFile(LocalSel.文件类型.Excel文件, LastFileName)
        ' SelectFile returns an empty string, not Nothing, on Cancel: the last name is kept and
        ' Nothing is returned.
        If m_strFileName <> String.Empty Then
            LastFileName = m_strFileName
            Dim ds As DataSet = OpenXlsFile(m_strFileName)
            If bFillData Then
                ' AutoFillDataset gets ds ByRef, so if filling fails this local becomes Nothing
                ' and Nothing is returned.
                AutoFillDataset(ds)
            End If
            Return ds
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Fills DBNull cells downward with the last non-null value in the same column, restarting for
    ''' every column. For example, a column A, null, null, B, null becomes A, A, A, B, B. Leading
    ''' nulls stay DBNull, because LastValue starts at DBNull.
    ''' </summary>
    Private Sub AutoFillDataset(ByRef ds As DataSet)
        Try
            If ds Is Nothing Then Return
            Dim LastValue As Object = DBNull.Value
            For Each DT As DataTable In ds.Tables
                For Each DC As DataColumn In DT.Columns
                    For Each DR As DataRow In DT.Rows
                        If IsDBNull(DR.Item(DC.ColumnName)) Then
                            DR.Item(DC.ColumnName) = LastValue
                        Else
                            LastValue = DR.Item(DC.ColumnName)
                        End If
                    Next DR
                    ' The reset keeps a value from one column out of the next column's leading
                    ' blanks.
                    LastValue = DBNull.Value
                Next DC
            Next DT
        Catch ex As Exception
            m_LastError.Type = 消息类型.错误
            m_LastError.Message = ex.Message
            m_LastError.DetailMsg = ex.ToString
            ds = Nothing
        End Try
    End Sub
End Class
