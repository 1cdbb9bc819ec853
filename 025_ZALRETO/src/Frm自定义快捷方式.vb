''' <summary>
''' A form for editing an ordered list of named shortcuts, each a name and a path, kept in an XML
''' file whose path is set through FileName before the form loads. On load, Beload reads that file
''' into m_dsData. If the file is missing, empty or yields no table, it builds an empty one with
''' GetKJFSDS instead. It then fills lvKJFS in XH order. The add, delete and move buttons change
''' only the list view. On OK, SaveKJFS rebuilds the table from the list, renumbers XH and writes it
''' back, and the form closes only if that succeeds.
''' </summary>
Public Class Frm自定义快捷方式
    Private m_strFileName As String
    Private m_dsData As New DataSet
    Private m_blnSaved As Boolean

    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal Value As String)
            m_strFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' The column names here must match the arrays passed to AddItemToLv and AddItemToDs, in the
    ''' same order. XH holds each row's position.
    ''' </summary>
    Private Function GetKJFSDS() As DataSet
        Dim ds As New DataSet
        ds.Tables.Add(New DataTable)
        With ds.Tables(0)
            .Columns.Add(New DataColumn("XH", GetType(Integer)))
            .Columns.Add(New DataColumn("KJFSM", GetType(String)))
            .Columns.Add(New DataColumn("YXLJ", GetType(String)))
        End With
        Return ds
    End Function

    Private Sub Beload()
        Try
            If DalteTia.FileLib.IsFileExists(m_strFileName, DalteTia.FileLib.路径判断条件.文件) = True Then
                ' A zero-length file is not read at all; the table count check below then supplies
                ' the empty schema.
                If New System.IO.FileInfo(m_strFileName).Length > 0 Then
                    m_dsData.ReadXml(m_strFileName, XmlReadMode.ReadSchema)
                End If
                If m_dsData.Tables.Count = 0 Then
                    m_dsData = GetKJFSDS()
                End If
            Else
                DalteTia.FileLib.CreateDirectory(m_strFileName)
                m_dsData = GetKJFSDS()
            End If
            With m_dsData.Tables(0)
                ' Sorting the view shows rows by stored XH, so XH values 3, 1, 2 are listed as 1,
                ' 2, 3 whatever their order in the file.
                .DefaultView.Sort = "XH asc"
            End With
            With lvKJFS
                .AddItemToLv(m_dsData.Tables(0).DefaultView, New String() {"KJFSM", "YXLJ"})
            End With
        Catch ex As Exception
            DalteTia.MessageShow.ShowMsg(ex.Message, DalteTia.MessageShow.MsgStyle.错误)
        End Try
    End Sub

    Private Sub AddKJFS()
        Dim lvitem As ListViewItem
        With New Frm快捷方式
            If .ShowDialog() = DialogResult.OK Then
                ' The new entry goes only into the list view; the table and file stay unchanged
                ' until SaveKJFS runs.
                lvitem = New ListViewItem(.AppName)
                lvitem.SubItems.Add(.AppPath)
                lvKJFS.Items.Add(lvitem)
            End If
            ' Disposed explicitly because a form shown with ShowDialog is not disposed when it
            ' closes.
            .Dispose()
        End With
    End Sub

    Private Sub SaveKJFS()
        ' Reset first so an early exit after a conversion error leaves it False, and btn确定 keeps
        ' the form open.
        m_blnSaved = False
        '0.清空
        m_dsData.Tables(0).Clear()
        '1.转换为结果集
        If lvKJFS.AddItemToDs(m_dsData.Tables(0), New String() {"KJFSM", "YXLJ"}) = False Then
            DalteTia.MessageShow.ShowMsg(lvKJFS.LastError, DalteTia.MessageShow.MsgStyle.错误)
            Exit Sub
        End If
        '2.设置编号
        DalteTia.clsDataSource.SetColValue(m_dsData.Tables(0), "XH", DalteTia.clsDataSource.编号设置方式.顺序编号)
        '3.保存到文件
        m_dsData.AcceptChanges()
        DalteTia.FileLib.CreateDirectory(m_strFileName)
        ' XH was just renumbered in list order, so moved rows are saved with their new positions.
        ' Writing the schema lets Beload read XH back as Integer.
        m_dsData.WriteXml(m_strFileName, System.Data.XmlWriteMode.WriteSchema)
        m_blnSaved = True
    End Sub

    Private Sub btn增加_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn增加.Click
        Cursor.Current = Cursors.WaitCursor
        Call AddKJFS()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btn删除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn删除.Click
        If DalteTia.MessageShow.ShowMsg("确定要删除该项吗?", DalteTia.MessageShow.MsgStyle.询问) = MsgBoxResult.Yes Then
            lvKJFS.DeleteItems()
        End If
    End Sub

    Private Sub btn上移_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn上移.Click
        lvKJFS.MoveItems(FCListView.移动方向.上移)
    End Sub

    Private Sub btn下移_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn下移.Click
        lvKJFS.MoveItems(FCListView.移动方向.下移)
    End Sub

    Private Sub btn确定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn确定.Click
        Cursor.Current = Cursors.WaitCursor
        Call SaveKJFS()
        If m_blnSaved Then
            Me.Close()
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btn关闭_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn关闭.Click
        ' Closes without saving, so unsaved list changes are lost.
        Me.Close()
    End Sub

    Private Sub Frm自定义快捷方式_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Call Beload()
        Cursor.Current = Cursors.Default
    End Sub
End Class
