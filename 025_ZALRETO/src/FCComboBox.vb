' Keeps a history of typed values per control ID in the XML file named by CXZFileName. It shows
' that history newest first in an editable drop-down with matching autocomplete. It works like
' FCCXZComboBox, but rows are keyed by COMBOID alone. SetComboBoxDataSource reloads the file and
' refills the list, and SaveUserValue appends a new value to file and list, trimming the oldest
' values once MaxValues is reached. CXZFileName must be set before either call.
Imports DalteTia
Imports System.IO

Public Class FCComboBox
    Inherits ComboBox

    Private m_strLastError As String
    ''' <summary>
    ''' Cap on stored values per ID; zero or less disables trimming.
    ''' </summary>
    Private m_iMaxValues As Integer = 20
    Private m_strCXZFileName As String

    Public ReadOnly Property LastError() As String
        Get
            Return Me.m_strLastError
        End Get
    End Property
    Public Property MaxValues() As Integer
        Get
            Return m_iMaxValues
        End Get
        Set(ByVal Value As Integer)
            Me.m_iMaxValues = Value
        End Set
    End Property
    Public Property CXZFileName() As String
        Get
            Return Me.m_strCXZFileName
        End Get
        Set(ByVal Value As String)
            Me.m_strCXZFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' A missing file gives a new table with COMBOID, CXZXH (sequence number) and CXZ (value),
    ''' which this method does not save.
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
                .Add(New DataColumn("CXZXH", GetType(Integer)))
                .Add(New DataColumn("CXZ", GetType(String)))
            End With
        End If
        Return ds
    End Function
    ''' <summary>
    ''' Fills Items and the autocomplete source from the same rows in descending CXZXH, so the last
    ''' saved value comes first. An ID with no rows gives an empty list, and True is returned in
    ''' every case.
    ''' </summary>
    Private Function SetComboDataSource(ByVal ds As DataSet, ByVal strID As String) As Boolean

        Dim strFilter As String = String.Format("COMBOID='{0}'", strID)
        Dim strSort As String = "CXZXH desc"

        Dim drs() As DataRow = ds.Tables(0).Select(strFilter, strSort)

        With Me
            .DropDownStyle = ComboBoxStyle.DropDown
            .Items.Clear()
            .BeginUpdate()
            If Not drs Is Nothing AndAlso drs.Length > 0 Then
                Dim dr As DataRow
                For Each dr In drs
                    .Items.Add(dr("CXZ").ToString())
                Next
            End If
            .EndUpdate()
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            .AutoCompleteSource = AutoCompleteSource.CustomSource
            Dim col As AutoCompleteStringCollection = New AutoCompleteStringCollection()
            If Not drs Is Nothing AndAlso drs.Length > 0 Then
                Dim dr As DataRow
                For Each dr In drs
                    col.Add(dr("CXZ").ToString())
                Next
            End If
            .AutoCompleteCustomSource = col
        End With
        Return True
    End Function
    ''' <summary>
    ''' Adds strValue for strID unless it is already stored, in which case it returns True and
    ''' changes nothing. CaseSensitive is left at the DataSet default, so a value differing only in
    ''' letter case from a stored one counts as present and is not saved.
    ''' </summary>
    Private Function SaveUserValue(ByVal strFileName As String, ByVal strID As String, ByVal strValue As String, ByVal iMaxValues As Integer) As Boolean
        Dim ds As DataSet = Me.GetComboStyle(strFileName)
        Dim iCount As Integer
        ' Doubling apostrophes keeps a value such as it's from breaking the quoted literal in the
        ' filter.
        Dim strFilter As String = String.Format("COMBOID='{0}' and CXZ='{1}'", strID, Replace(strValue, "'", "''"))
        Dim strSort As String = "CXZXH asc"
        Dim drs() As DataRow = ds.Tables(0).Select(strFilter, strSort)
        iCount = drs.Length
        Dim iSerialNO As Integer
        If iCount = 0 Then
            strFilter = String.Format("COMBOID='{0}'", strID)
            drs = ds.Tables(0).Select(strFilter, strSort)
            iCount = drs.Length
            If iCount = 0 Then
                iSerialNO = 0
            Else
                ' Rows are sorted ascending, so the last has the largest number; with 0 to 9
                ' stored, the new value gets 10.
                iSerialNO = drs(iCount - 1)("CXZXH") + 1
                ' Reaching or passing the limit drops the oldest rows and as many last list entries.
                If iMaxValues > 0 AndAlso iCount >= iMaxValues Then
                    ' Removes iCount - iMaxValues + 1 rows, so 20 stored with a cap of 20 removes
                    ' 1 and the file holds 20 after the add.
                    For i As Integer = 0 To iCount - iMaxValues
                        drs(i).Delete()
                        If Me.Items.Count > 0 Then Me.Items.RemoveAt(Me.Items.Count - 1)
                    Next
                End If
            End If
            Dim dr As DataRow = ds.Tables(0).NewRow()
            With dr
                .Item("COMBOID") = strID
                .Item("CXZXH") = iSerialNO
                .Item("CXZ") = strValue
            End With
            ds.Tables(0).Rows.Add(dr)
            ' AcceptChanges removes the deleted rows before the write, and WriteSchema keeps CXZXH
            ' an integer when the file is read back.
            ds.AcceptChanges()
            ds.WriteXml(strFileName, System.Data.XmlWriteMode.WriteSchema)
            ' Putting the newest value first matches the descending order used when the list is
            ' loaded.
            Me.Items.Insert(0, strValue)
        End If
        Return True
    End Function
#Region "公开方法或属性"
    Public Function SetComboBoxDataSource(ByVal strID As String) As Boolean
        Dim ds As DataSet = Me.GetComboStyle(Me.m_strCXZFileName)
        Return Me.SetComboDataSource(ds, strID)
    End Function
    Public Function SaveUserValue(ByVal strID As String, ByVal strValue As String) As Boolean
        Return Me.SaveUserValue(m_strCXZFileName, strID, strValue, m_iMaxValues)
    End Function
#End Region
End Class
