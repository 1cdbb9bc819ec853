' Edits an XML file as tables in a grid. The file is read into a DataSet with its inline schema,
' and the first table is shown in dgXML. The file path is kept in the grid's Tag so saves write
' back to the same file. When a file holds several tables, cboTable and btnOpenTable switch the
' grid to another table of the same DataSet. Functions report failure by returning False after
' filling m_sLastError, which the button handlers then show, and closing the form can be cancelled
' while unsaved edits remain.
Imports DalteTia.MessageShow
Imports UICommon.CtrlFun
Imports UICommon.LocalSel
Public Class FrmXMLEdit
    ''' <summary>
    ''' Filled by failing functions just before they return False, so the calling handler's ShowMsg
    ''' has a type and text to show.
    ''' </summary>
    Private m_sLastError As DalteTia.LogModule.YWMessage
    ''' <summary>
    ''' Setting this also hands the directory to cboFileName, keeping the file-name box on the same
    ''' directory as the form.
    ''' </summary>
    Public Property UserDataDir() As String
        Get
            Return Me.m_strUserDataDir
        End Get
        Set(ByVal value As String)
            Me.m_strUserDataDir = value
            Me.cboFileName.UserDataDir = value
        End Set
    End Property
    Private m_strUserDataDir As String
#Region "可定制函数"
    ''' <summary>
    ''' True only when the grid has a source and its DataSet has pending changes. The False cases
    ''' leave a warning (no source) or a notice (no edits) in m_sLastError.
    ''' </summary>
    Private Function IsDataHasModify() As Boolean
        Dim dtMain As DataSet
        If Me.dgXML.DataSource Is Nothing Then
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.警告
            Me.m_sLastError.Message = "数据表格为空!"
            Me.m_sLastError.DetailMsg = Me.m_sLastError.Message
            Return False
        End If
        ' Runs before HasChanges is read so an edit still open in the grid is counted.
        Me.dgXML.EndEdit数据表格()
        dtMain = DalteTia.clsDataSource.GetDesDataSrc(Me.dgXML.DataSource, DalteTia.clsDataSource.数据源.DataSet)
        If dtMain.HasChanges = False Then
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.通知
            Me.m_sLastError.Message = "数据表格未做修改!"
            Me.m_sLastError.DetailMsg = Me.m_sLastError.Message
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' An empty selection leaves the grid as it is and returns True, so cancelling the picker shows
    ''' no error.
    ''' </summary>
    Private Function BrowFile() As Boolean
        Dim strFileName As String
        strFileName = SelectFile(文件类型.XML, String.Empty)
        Me.cboFileName.Text = strFileName
        If Not String.IsNullOrEmpty(strFileName) Then
            Me.cboFileName.SaveInputValue()
            Return OpenFile(strFileName)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Opens the path typed into cboFileName. Empty text is reported as a warning instead of being
    ''' passed to ReadXml.
    ''' </summary>
    Private Function OpenFile() As Boolean
        Dim strFileName As String
        strFileName = Me.cboFileName.Text
        If Not String.IsNullOrEmpty(strFileName) Then
            Me.cboFileName.SaveInputValue()
            Return OpenFile(strFileName)
        Else
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.警告
            Me.m_sLastError.Message = "xml文件地址为空!"
            Me.m_sLastError.DetailMsg = Me.m_sLastError.Message
            Return False
        End If
    End Function
    ''' <summary>
    ''' Any read failure, including a file with no tables failing at Tables(0), is caught and stored
    ''' as an exception entry with the exception as detail.
    ''' </summary>
    Private Function OpenFile(ByVal strFileName As String) As Boolean
        Dim dtFile As DataSet
        Dim lSource As List(Of String)
        Try
            dtFile = New DataSet
            ' ReadSchema pairs with the WriteSchema in SaveData, so column types survive a load
            ' and save round trip.
            dtFile.ReadXml(strFileName, XmlReadMode.ReadSchema)
            ' Marks every loaded row unchanged. Without it every row would count as added, and a
            ' save prompt would appear before any edit.
            dtFile.AcceptChanges()
            lSource = New List(Of String)
            For Each dtTable As DataTable In dtFile.Tables
                lSource.Add(dtTable.TableName)
            Next
            ' The table names are added in Tables order, so SelectedIndex equals the table index
            ' used by OpenTable. For example, with tables A and B, index 1 picks B.
            If lSource.Count = 1 Then
                Me.cboTable.Enabled = False
                Me.btnOpenTable.Enabled = False
            Else
                With Me.cboTable
                    .Enabled = True
                    .DropDownStyle = ComboBoxStyle.DropDownList
                    .Items.Clear()
                    .Items.AddRange(lSource.ToArray)
                    .SelectedIndex = 0
                End With
                Me.btnOpenTable.Enabled = True
            End If
            With Me.dgXML
                ' SaveData reads this path back to know where to write.
                .Tag = strFileName
                .DataSource = dtFile.Tables(0)
            End With
            Return True
        Catch ex As Exception
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.异常
            Me.m_sLastError.Message = "打开xml文件失败!"
            Me.m_sLastError.DetailMsg = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With no changes, this returns False, so btnSave shows the notice instead of a success
    ''' message.
    ''' </summary>
    Private Function Save() As Boolean
        If Not IsDataHasModify() Then
            Return False
        End If
        Return SaveData()
    End Function
    ''' <summary>
    ''' Writes every table of the DataSet, with schema, to the path from Tag. AcceptChanges then
    ''' clears the shown table's change flags so it no longer counts as modified.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim strFileName As String
        Dim dtFile As DataSet
        strFileName = Me.dgXML.Tag.ToString
        dtFile = DalteTia.clsDataSource.GetDesDataSrc(Me.dgXML.DataSource, DalteTia.clsDataSource.数据源.DataSet)
        dtFile.WriteXml(strFileName, XmlWriteMode.WriteSchema)
        CType(Me.dgXML.DataSource, DataTable).AcceptChanges()
        Return True
    End Function
    ''' <summary>
    ''' True means closing may go on: no changes, saved, or the user chose No. Cancel returns False.
    ''' </summary>
    Private Function AwakSaveWhenModify() As Boolean
        If Not IsDataHasModify() Then
            Return True
        End If
        Select Case DalteTia.MessageShow.ShowMsg("数据表格已经修改,是否保存?", DalteTia.MessageShow.MsgStyle.YesNoCancel)
            Case MsgBoxResult.Yes
                Return SaveData()
            Case MsgBoxResult.No
                Return True
            Case MsgBoxResult.Cancel
                Return False
        End Select
    End Function
    Private Function FormClose() As Boolean
        Return AwakSaveWhenModify()
    End Function
    ''' <summary>
    ''' Only swaps the grid's source within the loaded DataSet, so edits in other tables stay in
    ''' memory until SaveData writes them all.
    ''' </summary>
    Private Function OpenTable() As Boolean
        If Me.dgXML.DataSource IsNot Nothing Then
            With Me.dgXML
                .DataSource = CType(.DataSource, DataTable).DataSet.Tables(Me.cboTable.SelectedIndex)
            End With
            Return True
        Else
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.警告
            Me.m_sLastError.Message = "当前视图数据源为空!"
            Me.m_sLastError.DetailMsg = Me.m_sLastError.Message
            Return False
        End If
    End Function
#End Region
#Region "事件函数"
    Private Sub btnBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrow.Click
        ' The wait cursor covers the file dialog and the load, and is reset after.
        Cursor.Current = Cursors.WaitCursor
        If Not BrowFile() Then
            ShowMsg(Me.m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Cursor.Current = Cursors.WaitCursor
        If Not OpenFile() Then
            ShowMsg(Me.m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Cursor.Current = Cursors.WaitCursor
        If Not Save() Then
            ShowMsg(Me.m_sLastError)
        Else
            SaveSuccessMsg()
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, so the unsaved-changes prompt also runs here.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FrmXMLEdit_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not FormClose() Then
            ' Keeps the form open when the user cancels the save prompt.
            e.Cancel = True
        End If
    End Sub
    Private Sub FrmXMLEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormZoom(Me)
    End Sub
#End Region
    Private Sub btnOpenTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenTable.Click
        If Not OpenTable() Then
            ShowMsg(Me.m_sLastError)
        End If
    End Sub
End Class
