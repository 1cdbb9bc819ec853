''' <summary>
''' Filters a DataView's rows through a set of drop-down lists, each paired by index with a column
''' name and filled with that column's distinct values. Any committed selection rebuilds the view's
''' RowFilter from all lists at once. The view either comes from the grid's DataSource or is passed
''' in directly. Init must run after the data is bound, because it fills the lists and attaches the
''' selection handlers. A list whose column is absent or has no values is hidden and adds no
''' condition.
''' </summary>
Public Class FilterData
    Private m_dgv As DataGridView
    Private m_cobx() As ComboBox

    Private m_fieldNames() As String
    Private m_dataView As DataView
    ''' <summary>
    ''' This extra condition is ANDed onto every rebuilt filter, and Nothing means none. A new value
    ''' only takes effect on the next committed selection.
    ''' </summary>
    Private m_strFilter As String = Nothing
    Public Property Filter() As String
        Get
            Return m_strFilter
        End Get
        Set(ByVal Value As String)
            m_strFilter = Value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the view refills every list from the new data but does not touch its RowFilter.
    ''' </summary>
    Public Property DataView() As DataView
        Set(ByVal Value As DataView)
            Dim i As Integer

            m_dataView = Value
            For i = 0 To m_cobx.Length - 1
                SetFilterControl(m_fieldNames(i), m_cobx(i), "全部")
            Next
        End Set
        Get
            Return m_dataView
        End Get
    End Property
    ''' <summary>
    ''' fieldNames needs at least as many entries as cobx, since both arrays are read with the same
    ''' index.
    ''' </summary>
    Public Sub New(ByVal fieldNames() As String, ByRef cobx() As ComboBox, ByRef dgv As DataGridView)
        m_cobx = cobx
        m_fieldNames = fieldNames
        m_dgv = dgv
        ' DataSource must be a DataView or Nothing here; any other bound type makes CType throw.
        m_dataView = CType(m_dgv.DataSource, DataView)
    End Sub
    Public Sub New(ByVal fieldNames() As String, ByRef cobx() As ComboBox, ByRef dv As DataView)
        m_cobx = cobx
        m_fieldNames = fieldNames
        m_dataView = dv

    End Sub
    Public Sub Init()
        Dim i As Integer

        If Not m_dgv Is Nothing Then m_dataView = CType(m_dgv.DataSource, DataView)
        For i = 0 To m_cobx.Length - 1
            SetFilterControl(m_fieldNames(i), m_cobx(i), "全部")
            AddHandler m_cobx(i).SelectionChangeCommitted, AddressOf Me.cbo_SelectionChangeCommitted
        Next
    End Sub
    ''' <summary>
    ''' A column with one distinct value gets a disabled list without the 全部 entry. With several
    ''' values, 全部 is inserted first and selected, so the initial state filters nothing.
    ''' </summary>
    Private Sub SetFilterControl(ByVal strFieldName As String, ByRef cbo As ComboBox, ByVal strDefValue As String)

        If cbo Is Nothing Then Exit Sub
        If Not m_dataView Is Nothing Then
            If m_dataView.Table.Columns.Contains(strFieldName) Then
                Dim objValues() As Object = clsDataSource.GetDistinctColValue(m_dataView, strFieldName)
                If objValues Is Nothing Then
                    cbo.Visible = False
                Else
                    cbo.Visible = True
                    With cbo
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .Items.Clear()
                        .Items.AddRange(objValues)
                        If objValues.Length = 1 Then
                            cbo.Enabled = False
                        Else
                            .Items.Insert(0, "全部")
                            cbo.Enabled = True
                        End If
                        If .Items.Count > 0 Then .SelectedIndex = 0
                    End With
                End If
            Else
                cbo.Visible = False
            End If
        End If
        cbo.Text = strDefValue
    End Sub
    Private Sub cbo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        FilterData()
    End Sub
    ''' <summary>
    ''' strBaseFilter is Nothing, which VB treats as equal to String.Empty, so (1=1) is always the
    ''' first clause. It keeps the joined text valid when no list contributes and Filter is
    ''' appended. Example: A set to x and B on 全部 gives (1=1) and (A='x').
    ''' </summary>
    Private Sub FilterData()
        Dim strBaseFilter As String = Nothing
        Dim alFilter As List(Of String) = New List(Of String)
        Dim strTmp As String = String.Empty

        If strBaseFilter = String.Empty Then
            alFilter.Add("(1=1)")
        Else
        End If
        For i As Integer = 0 To m_cobx.Length - 1
            strTmp = GetControlFilter(m_fieldNames(i), m_cobx(i))
            If Not String.IsNullOrEmpty(strTmp) Then alFilter.Add(strTmp)
        Next
        If m_strFilter Is Nothing Then
            m_dataView.RowFilter = String.Join(" and ", alFilter.ToArray())
        Else
            m_dataView.RowFilter = String.Join(" and ", alFilter.ToArray()) + " and " + m_strFilter
        End If
    End Sub

    Private Function GetControlFilter(ByVal strFieldName As String, ByRef cbo As ComboBox) As String
        Dim strFilter As String = String.Empty
        If Not cbo Is Nothing AndAlso cbo.Visible Then
            If m_dataView.Table.Columns.Contains(strFieldName) Then
                Dim strColValue As String = cbo.Text
                ' Quotes are doubled for RowFilter string literals, so O'Neil becomes
                ' (Name='O''Neil').
                If strColValue <> "全部" Then
                    strFilter = String.Format("({0}='{1}')", strFieldName, strColValue.Replace("'", "''"))
                End If
            End If
        End If
        Return strFilter
    End Function
End Class
