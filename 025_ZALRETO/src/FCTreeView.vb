' Extends the WinForms TreeView with several ways to fill it: grouped levels built from the tables
' of a DataSet, a scan of directories and files, an XML menu file that can also be written back,
' and single paths added on demand. Data-bound filling reads parallel per-level settings (table
' index, display, value, tip and filter fields, image index) through GetNodeInfo, and Initial
' recurses through AddNodesToGroup, turning each parent row's filter fields into the
' DataTable.Select expression for the next level. File and XML nodes carry a two-element Tag of a
' type code and a value, and the type code doubles as image index and XML Type. The full node text
' is kept in ToolTipText so the shown text can be shortened, and duplicate checks, cross-tree
' lookups and XML export use that full text. A bound ComboBox rebuilds the tree from a copy of the
' first data set whenever the user commits a new selection.
Imports DalteTia

Public Class FCTreeView
    Inherits System.Windows.Forms.TreeView

#Region "1.定义变量"
#Region "1.1树状数据源"
    ''' <summary>
    ''' The set the tree is actually built from; after a combo filter it holds the filtered copy
    ''' assigned back through DataSource.
    ''' </summary>
    Private m_dsTreeView As DataSet                                 '树状数据源数据集.
    ''' <summary>
    ''' Unfiltered snapshot taken the first time DataSource receives data; BindByCboFilter always
    ''' starts from a copy of it, so successive combo choices never stack their filters.
    ''' </summary>
    Private m_dsTreeViewOri As DataSet                              '树状数据源数据集,原始不过滤数据.

    Private m_strMainNodeText As String                             '主节点名称.
    ''' <summary>
    ''' Per-level table index into the data set; its length sets how many levels are built, and at
    ''' level 0 the value -1 means one fixed root node instead of a table.
    ''' </summary>
    Private m_iGroupIndex() As Integer                              '分组所取表的索引.
    Private m_strDisplayField() As String                           '显示值字段名称.
    ''' <summary>
    ''' Row is the level, columns are field names whose row values become that node's Tag; empty
    ''' names are skipped by GetFieldValue.
    ''' </summary>
    Private m_strValueField(,) As String                            '实际值字段名称.
    Private m_strTipField() As String                               '节点提示信息字段名称.
    ''' <summary>
    ''' Row is the level, columns are fields whose values in the parent level's row restrict this
    ''' level's rows; the row for level 0 is never read because the first level is always selected
    ''' with an empty filter.
    ''' </summary>
    Private m_strFilterField(,) As String                           '筛选字段条件.
    Private m_iImageIndex() As Integer                              '图标索引.
    Private m_dtTreeView As DataTable                               '数据表.
    ''' <summary>
    ''' Chooses which per-level setting GetNodeInfo returns for a given level index.
    ''' </summary>
    Public Enum 扩展属性
        表索引 = 0
        显示值字段名称 = 1
        实际值字段名称 = 2
        图标索引 = 3
        字段筛选条件 = 4
        节点提示字段名称 = 5
    End Enum
    Private m_aryAddNode As ArrayList = New ArrayList               '记录树状结构中有实际所指的节点.
#End Region
#Region "1.2复选框"
    Private m_tvChkNodes As TreeNodeCollection                      '保存现在的节点信息.

#End Region '1.2复选框

#Region "1.3文件树"
    ''' <summary>
    ''' When True, a mouse check on a node that has children is copied to its whole subtree in
    ''' OnAfterCheck.
    ''' </summary>
    Private m_bChChild As Boolean                                   '是否选中子节点时,是否一并选中.
    Private m_strFilePath As String                                 '文件路径.
    Private m_strPathName As String                                 '用于定义顶层目录别名.
    ''' <summary>
    ''' Kept in step with FilePath; element i pairs with the alias at the same position in
    ''' m_strPathNames.
    ''' </summary>
    Private m_strFilePaths() As String                              '文件路径数组.
    Private m_strPathNames() As String                              '节点名称数组.
    Private m_strFilter As String                                   '文件过滤字符.
#End Region '1.3文件树

#Region "1.4选中时颜色"
    Private m_colSel As Color = ZALRETO.ZALRETOCommon.SELECTBACKCOLOR   '选中的颜色
    Private m_colUnSel As Color = ZALRETO.ZALRETOCommon.UNSELECTBACKCOLOR   '未选中的颜色
#End Region

#Region "1.5显示长度度"
    ''' <summary>
    ''' Zero or below turns shortening off in CutNodeText and CutLeafNodesText.
    ''' </summary>
    Private m_iDisplayTextLength As Integer = -1                    '显示的长度,默认全部显示.

    Public Property DisplayTextLength() As Integer
        Get
            Return m_iDisplayTextLength
        End Get
        Set(ByVal Value As Integer)
            m_iDisplayTextLength = Value
        End Set
    End Property
#End Region

#Region "1.6错误信息"
    ''' <summary>
    ''' Set by AddAllDataRow and BindByCboFilter when they return False, so callers read the reason
    ''' here.
    ''' </summary>
    Protected m_sLastError As DalteTia.LogModule.YWMessage
    Public ReadOnly Property LastError() As DalteTia.LogModule.YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

#End Region
#End Region

#Region "2.函数"
#Region "2.1新建"
    ''' <summary>
    ''' Fixed 20-pixel indent and row height; BackColor is set again by Initial.
    ''' </summary>
    Public Sub New()
        Me.BackColor = ZALRETO.ZALRETOCommon.BACKCOLOR
        Me.Indent = 20  '节点缩进
        Me.ItemHeight = 20  '节点高度
    End Sub
#End Region
#Region "2.2数据源"
#Region "2.2.1数据源"
    Public Property DataSource() As Object
        Get
            Return m_dsTreeView
        End Get
        Set(ByVal Value As Object)
            ' Assigning Nothing drops the snapshot, so the next non-empty assignment becomes the
            ' new unfiltered original.
            If (Value Is Nothing) Then Me.m_dsTreeViewOri = Nothing
            ' The value is converted to a DataSet by clsDataSource.GetDesDataSrc before it is
            ' stored.
            Me.m_dsTreeView = CType(clsDataSource.GetDesDataSrc(Value, clsDataSource.数据源.数据集), DataSet)
            ' Only the first data after a reset is copied; later assignments, such as the filtered
            ' copy from BindByCboFilter, leave the snapshot untouched.
            If Me.m_dsTreeViewOri Is Nothing AndAlso Me.m_dsTreeView IsNot Nothing Then
                Me.m_dsTreeViewOri = m_dsTreeView.Copy()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replacing this changes the base that every later combo filter starts from.
    ''' </summary>
    Public Property OriDataSource() As DataSet
        Get
            Return m_dsTreeViewOri
        End Get
        Set(ByVal Value As DataSet)
            m_dsTreeViewOri = Value
        End Set
    End Property
#End Region
#Region "2.2.2分组索引"
    Public Property GroupIndex() As Integer()
        Get
            Return m_iGroupIndex
        End Get
        Set(ByVal Value As Integer())
            m_iGroupIndex = Value
        End Set
    End Property
#End Region
#Region "2.2.3所取值显示字段"
    Public Property GroupDisplayFiled() As String()
        Get
            Return m_strDisplayField
        End Get
        Set(ByVal Value As String())
            m_strDisplayField = Value
        End Set
    End Property
#End Region
#Region "2.2.4实际值字段"
    Public Property GroupValueFiled() As String(,)
        Get
            Return m_strValueField
        End Get
        Set(ByVal Value As String(,))
            m_strValueField = Value
        End Set
    End Property
#End Region
#Region "2.2.5筛选字段结构串."
    ''' <summary>筛选字段结构串</summary>
    ''' <value>当Index=1时,controller='89',则controller='@controller'</value>
    ''' <returns>取得便利的筛选字段名称.</returns>
    Public Property GroupFilterField() As String(,)
        Get
            Return m_strFilterField
        End Get
        Set(ByVal Value As String(,))
            m_strFilterField = Value
        End Set
    End Property
#End Region
#Region "2.2.6提示信息字段"
    Public Property GroupTipField() As String()
        Get
            Return m_strTipField
        End Get
        Set(ByVal Value As String())
            m_strTipField = Value
        End Set
    End Property
#End Region
#Region "2.2.7图标索引"
    Public Property GroupImageIndex() As Integer()
        Get
            Return m_iImageIndex
        End Get
        Set(ByVal Value As Integer())
            m_iImageIndex = Value
        End Set
    End Property
#End Region
#End Region
#Region "2.3复选相关操作"
#Region "2.3.1是否选中子节点时同时选中子节点"
    Public Property CheckChildren() As Boolean

        Get
            Return m_bChChild
        End Get
        Set(ByVal Value As Boolean)
            m_bChChild = Value
        End Set
    End Property

#Region "选中节点,包含信息,节点名称,节点索引"

    ''' <summary>
    ''' Each read walks the whole tree again and returns only checked leaf nodes; checked parents
    ''' are not included.
    ''' </summary>
    Public ReadOnly Property CheckNodes() As ArrayList
        Get
            Return GetChkNodes()
        End Get
    End Property
    Public ReadOnly Property CheckNodeTexts() As String()
        Get
            Dim strPath() As String = Nothing
            Dim i As Integer = 0
            Dim tnNode As TreeNode

            ' CheckNodes is rebuilt on both reads here; when no leaf is checked the loop never
            ' runs and Nothing is returned instead of an empty array.
            If CheckNodes IsNot Nothing Then

                For Each tnNode In CheckNodes
                    ReDim Preserve strPath(i)
                    strPath(i) = tnNode.Text
                    i += 1
                Next
            Else
                Return Nothing
            End If
            Return strPath
        End Get
    End Property
    Public ReadOnly Property CheckNodeTags() As Object()
        Get
            Dim ary() As Object = Nothing
            Dim i As Integer = 0
            Dim tnNode As TreeNode

            ' Same pattern as CheckNodeTexts: tags of checked leaves in tree order, or Nothing
            ' when none are checked.
            If CheckNodes IsNot Nothing Then
                For Each tnNode In CheckNodes
                    ReDim Preserve ary(i)
                    ary(i) = tnNode.Tag
                    i += 1
                Next
            Else
                Return Nothing
            End If
            Return ary
        End Get
    End Property

#End Region
#End Region
#End Region
#Region "2.3获取子节点"
#Region "2.5.1所有子节点"
    Public Function GetAllLeafNode() As ArrayList
        '可兼容[System.Collections.ArrayList] 返回类型.

        Dim ary As New ArrayList

        GetAllLeafNode(ary, Me.Nodes)

        Return ary
    End Function
    ''' <summary>
    ''' Depth-first: a node without children is collected, a node with children is never added
    ''' itself, only its descendants.
    ''' </summary>
    Private Sub GetAllLeafNode(ByRef ary As ArrayList, ByRef NodeColl As TreeNodeCollection)

        For Each node As TreeNode In NodeColl
            If IsLeafNode(node) Then
                ary.Add(node)
            Else
                GetAllLeafNode(ary, node.Nodes)
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Walks Parent links up from the selected node; a selected node is required, since
    ''' GetTopParent reads Parent on the node it receives.
    ''' </summary>
    Public ReadOnly Property SelTopParentNode() As TreeNode
        Get
            Return GetTopParent(Me.SelectedNode)
        End Get
    End Property
#Region "2.3.2选中全部叶节点"
    Public Sub SelectAllLeaf()
        SelectAllLeaf(Me.Nodes, True)
    End Sub
    Public Sub UnSelectAllLeaf()
        SelectAllLeaf(Me.Nodes, False)
    End Sub
    ''' <summary>
    ''' Sets Checked on leaves only, so parent nodes keep their own state.
    ''' </summary>
    Private Sub SelectAllLeaf(ByRef mainNode As TreeNodeCollection, ByRef bSel As Boolean)
        For Each tvNode As TreeNode In mainNode
            If IsLeafNode(tvNode) Then
                tvNode.Checked = bSel
            Else
                SelectAllLeaf(tvNode.Nodes, bSel)
            End If
        Next
    End Sub
#End Region
#Region "2.3.3展开与折叠"
    ''' <summary>
    ''' Selecting the first root after expanding scrolls the tree back to the top and, with
    ''' checkboxes off, applies the selection colour through OnAfterSelect.
    ''' </summary>
    Public Sub ExpandAll2()
        Me.ExpandAll()
        If Me.Nodes IsNot Nothing AndAlso Me.Nodes.Count > 0 Then
            Me.SelectedNode = Me.Nodes(0)
            Me.SelectedNode.EnsureVisible()
        End If
    End Sub
    ''' <summary>
    ''' Root nodes are re-expanded after the full collapse so the first level of children stays
    ''' visible.
    ''' </summary>
    Public Sub CollapseAll2()
        Me.CollapseAll()
        For Each tvNode As TreeNode In Me.Nodes
            tvNode.Expand()
        Next
    End Sub
#End Region
#End Region
#Region "2.4文件树"
#Region "2.4.1文件路径"
    Public Property FilePath() As String
        Get
            Return m_strFilePath
        End Get
        Set(ByVal Value As String)
            m_strFilePath = Value
            ' Comma-separated list; a path that itself contains a comma is split into two entries.
            m_strFilePaths = Split(Value, ",")
        End Set
    End Property
#End Region
#Region "2.4.2顶层目录路径"
    Public Property PathName() As String
        Get
            Return m_strPathName
        End Get
        Set(ByVal Value As String)
            m_strPathName = Value
            ' Aliases match FilePath entries by position; an empty or missing alias falls back to
            ' the folder name.
            m_strPathNames = Split(m_strPathName, ",")
        End Set
    End Property
#End Region
#Region "2.4.3文件过滤格式"
    Public Property FilterExtend() As String

        Get
            Return m_strFilter
        End Get
        Set(ByVal Value As String)
            m_strFilter = Value
        End Set
    End Property
#End Region
#Region "2.4.4遍历文件"
    ''' <summary>
    ''' FilePath must be set first, since the loop reads the split path array; existing nodes are
    ''' cleared before the scan.
    ''' </summary>
    Public Sub InitialFileList()

        '开始遍历.
        Me.Nodes.Clear()
        Dim mNode As TreeNode
        Dim strNodeText As String
        For i As Integer = 0 To m_strFilePaths.Length - 1
            ' For example, FilePath "C:\a,C:\b" with PathName "Docs" gives roots "Docs" and the
            ' last folder name of C:\b.
            If m_strPathNames Is Nothing OrElse _
                i >= m_strPathNames.Length OrElse _
                m_strPathNames(i) = String.Empty Then
                strNodeText = DalteTia.FileLib.GetLastDir(m_strFilePaths(i))
            Else
                strNodeText = m_strPathNames(i)
            End If
            mNode = Me.Nodes.Add(strNodeText)
            mNode.ImageIndex = 0
            ' Type code 0 marks a folder; the Integer is converted to the String "0" inside the
            ' String array.
            mNode.Tag = New String() {(0), m_strFilePaths(i)}
            Me.InitialFileList(mNode.Nodes, m_strFilePaths(i), m_strFilter)
        Next
    End Sub
    ''' <summary>遍历文件</summary>
    Public Sub InitialFileList(ByRef mainNode As TreeNodeCollection, ByVal strFileDir As String, ByVal strFilter As String)
        Dim mNode As TreeNode
        ' Sub-folders are added before files, each followed by its own recursive scan, so folders
        ' appear first at every level.
        Dim strDirectory() As String = DalteTia.FileLib.GetDirectories(strFileDir)

        If strDirectory IsNot Nothing Then
            For Each strDir As String In strDirectory
                mNode = mainNode.Add(DalteTia.FileLib.GetLastDir(strDir))
                mNode.ImageIndex = 0
                mNode.SelectedImageIndex = mNode.ImageIndex
                mNode.Tag = New String() {(0), strDir}
                InitialFileList(mNode.Nodes, strDir, strFilter)
            Next
        End If
        ' Files matching strFilter get type code 1 and image 1, while folders get 0, the same
        ' codes AddLeafNode and the XML Type attribute use.
        Dim strFiles() As String = DalteTia.FileLib.GetFiles(strFileDir, strFilter)

        If Not strFiles Is Nothing Then
            For Each strFileName As String In strFiles
                mNode = mainNode.Add(DalteTia.FileLib.GetPathProperty(strFileName, DalteTia.FileLib.路径属性.文件名))
                mNode.ImageIndex = 1
                mNode.SelectedImageIndex = mNode.ImageIndex
                mNode.Tag = New String() {(1), strFileName}
                mNode = Nothing
            Next
        End If


    End Sub
#End Region
#End Region
#Region "2.5配置文件"
#Region "2.5.1XML文件"
    Private m_strXMLPath As String
    Public Property XMLPath() As String
        Get
            Return Me.m_strXMLPath
        End Get
        Set(ByVal value As String)
            Me.m_strXMLPath = value
        End Set
    End Property

#Region "2.5.1.1导入XML文件"
    ''' <summary>
    ''' Replaces all nodes with the children of the XML root element; returns False when loading or
    ''' conversion fails, with the exception logged.
    ''' </summary>
    Public Function Xml2Tree(ByVal bLoadDocumentOnly As Boolean) As Boolean

        Try
            Dim xDoc As New Xml.XmlDocument
            xDoc.Load(Me.m_strXMLPath)
            Dim xNodeList As Xml.XmlNodeList = xDoc.DocumentElement.ChildNodes

            ' BeginUpdate stops repainting while nodes are rebuilt; EndUpdate must run on the
            ' early return as well so painting resumes.
            Me.BeginUpdate()
            Me.Nodes.Clear()
            If Not XmlNode2TreeNode(xNodeList, Me.Nodes, bLoadDocumentOnly) Then
                Me.EndUpdate()
                Return False
            End If
            ' Shortening runs after the whole tree exists, because CutLeafNodesText only reaches
            ' leaves of the current tree.
            CutLeafNodesText()
            Me.EndUpdate()
            Return True
        Catch ex As Exception
            modOutputLog.OutputLog(ex, Nothing)
            Return False
        End Try
    End Function
#End Region
#Region "2.5.1.2XML节点转变成树状节点"

    Private Function XmlNode2TreeNode(ByVal XMLNodes As Xml.XmlNodeList, ByVal treeNodes As System.Windows.Forms.TreeNodeCollection, ByVal bLoadDocumentOnly As Boolean) As Boolean
        Try
            ' With bLoadDocumentOnly, any element whose Type is not "0" is skipped together with
            ' its whole subtree.
            For Each Xmlnd As Xml.XmlNode In XMLNodes
                '当只加载文件时,判断选中的节点类型是否为文件.
                If bLoadDocumentOnly AndAlso _
                  Xmlnd.Attributes("Type").Value <> CStr(0) Then
                    Continue For
                End If

                Dim tnNode As New TreeNode
                ' Each child must carry Title, Type and Value attributes; a child without them, a
                ' text or comment node included, raises an exception that makes the whole load
                ' return False.
                tnNode.Text = Xmlnd.Attributes("Title").Value
                tnNode.ToolTipText = Xmlnd.Attributes("Title").Value
                tnNode.Tag = New String() {(Xmlnd.Attributes("Type").Value), (Xmlnd.Attributes("Value").Value)}

                ' A non-empty Type must be an integer string, since it is reused as the image
                ' index.
                If Not String.IsNullOrEmpty(CStr(tnNode.Tag(0))) Then
                    tnNode.ImageIndex = CInt(tnNode.Tag(0))
                    tnNode.SelectedImageIndex = CInt(tnNode.Tag(0))
                End If
                ' Children are converted before the node is attached, and a failure anywhere below
                ' stops the whole conversion.
                If Xmlnd.HasChildNodes Then
                    If Not XmlNode2TreeNode(Xmlnd.ChildNodes, tnNode.Nodes, bLoadDocumentOnly) Then
                        Return False
                    End If

                End If
                treeNodes.Add(tnNode)
            Next
            Return True
        Catch ex As Exception
            modOutputLog.OutputLog(ex, Nothing)
            Return False
        End Try
    End Function
#End Region
#Region "2.5.1.3导出XML文件"
    ''' <summary>
    ''' Writes the tree to XMLPath under a &lt;menu&gt; root, overwriting the file; an empty path
    ''' shows a message and returns False.
    ''' </summary>
    Public Function Tree2XML() As Boolean
        Try

            '路径不能为空.
            If String.IsNullOrEmpty(Me.m_strXMLPath) Then
                MessageShow.ShowMsg("未指定储存路径. ", MessageShow.MsgStyle.Critical)
                Return False
            End If

            Dim xmlD As New Xml.XmlDocument
            xmlD.LoadXml("<menu></menu>")
            Dim xmlE As Xml.XmlNode = xmlD.DocumentElement
            ' The declaration is placed before the root element so it comes first in the saved
            ' file.
            xmlD.InsertBefore(xmlD.CreateXmlDeclaration("1.0", "utf-8", "yes"), xmlE)

            If Not TreeNode2XmlNode(Me.Nodes, xmlE) Then
                Return False
            End If
            xmlD.Save(Me.m_strXMLPath)
            Return True
        Catch ex As Exception
            modOutputLog.OutputLog(ex, Nothing)
            Return False
        End Try
    End Function
#Region "2.5.1.4树状节点转变成XML节点"
    ''' <summary>
    ''' Writes one Item element per node with Title, Type and Value attributes, recursing into
    ''' children, in the same shape Xml2Tree reads.
    ''' </summary>
    Private Function TreeNode2XmlNode(ByVal treeNodes As System.Windows.Forms.TreeNodeCollection, ByVal XmlNode As Xml.XmlNode) As Boolean

        Try
            Dim xAttr As Xml.XmlAttribute
            Dim x As Xml.XmlNode
            Dim xDoc As Xml.XmlDocument = XmlNode.OwnerDocument
            Dim tnNode As TreeNode
            For Each tnNode In treeNodes
                x = xDoc.CreateNode("element", "Item", "")

                xAttr = xDoc.CreateAttribute("Title")
                ' ToolTipText rather than Text is saved, because Text may have been shortened by
                ' CutNodeText while ToolTipText keeps the full title.
                xAttr.Value = tnNode.ToolTipText
                x.Attributes.Append((xAttr))

                xAttr = xDoc.CreateAttribute("Type")
                ' Every node's Tag must be an indexable value with at least two elements;
                ' otherwise the exception is logged and export returns False.
                xAttr.Value = CStr(tnNode.Tag(0))
                x.Attributes.Append(xAttr)

                xAttr = xDoc.CreateAttribute("Value")
                xAttr.Value = CStr(tnNode.Tag(1))
                x.Attributes.Append(xAttr)

                XmlNode.AppendChild(x)
                If tnNode.Nodes.Count > 0 Then
                    If Not TreeNode2XmlNode(tnNode.Nodes, x) Then
                        Return False
                    End If

                End If
            Next
            Return True
        Catch ex As Exception
            modOutputLog.OutputLog(ex, Nothing)
            Return False
        End Try
    End Function
#End Region
#End Region
#End Region
#End Region
#Region "检测是否有重名节点"
    ''' <summary>
    ''' Looks only at the direct children in tvNodes, matching on full title and type code; returns
    ''' the first match or Nothing.
    ''' </summary>
    Public Function CheckSameName(ByVal tvSourceNode As TreeNode, ByVal tvNodes As TreeNodeCollection) As TreeNode
        For Each tvNode As TreeNode In tvNodes
            If tvNode.ToolTipText = tvSourceNode.ToolTipText AndAlso (tvNode.Tag(0) = tvSourceNode.Tag(0)) Then
                Return tvNode
            End If
        Next
        Return Nothing
    End Function
#End Region
#End Region
#Region "3抽象函数"
#Region "3.0.1初始化数据节点"
    ''' <summary>
    ''' GroupIndex and DataSource must be set before calling; existing nodes are not cleared here,
    ''' so callers clear Nodes first when rebuilding.
    ''' </summary>
    Public Sub Initial()
        Me.BackColor = ZALRETO.ZALRETOCommon.BACKCOLOR
        '求得分组的值.

        Dim ILen As Integer = m_iGroupIndex.Length
        Dim iCol As Integer = m_dsTreeView.Tables.Count

        '主节点为空,只而且未多选择的一个数据表.
        If ILen < 1 Then     '未选择数据表,且未指定主节点.
            Exit Sub
        End If

        Dim iGroupIndex As Integer = m_iGroupIndex(0)

        Dim tvNode As TreeNode
        ' With -1 at level 0, the level-0 display entry is used as literal node text, not as a
        ' field name, and the table levels start at 1 under that node.
        If iGroupIndex = -1 Then '主数据表.
            tvNode = Nodes.Add(GetNodeInfo(0, 扩展属性.显示值字段名称))
            tvNode.ImageIndex = CInt(GetNodeInfo(0, 扩展属性.图标索引))
            If ILen > 1 Then
                Try
                    ' Errors are logged, not raised, so nodes added before the failure remain in
                    ' the tree.
                    AddNodesToGroup(tvNode, 1, String.Empty)
                Catch ex As Exception
                    modOutputLog.OutputLog(ex, Nothing)
                End Try
            End If
        Else
            Try
                ' Level 0 rows become root nodes, each with its own subtree.
                AddNodesToGroup(Nothing, 0, String.Empty)
            Catch ex As Exception
                modOutputLog.OutputLog(ex, Nothing)
            End Try

        End If

    End Sub
#End Region
#Region "3.0.2添加节点"
    ''' <summary>
    ''' Element 0 only chooses the start. Empty means under the first root node; anything else means the root
    ''' collection. Elements 1 and up are the path, matched level by level on Text.
    ''' </summary>
    Public Sub AddNodeToTree(ByVal strNodeVal As String(), ByVal strNodeTag As Object(,))

        ' strNodeVal(i) is the text for level i and row i of strNodeTag becomes that node's Tag;
        ' the image index also comes from level i of GroupImageIndex.
        Dim iLen As Integer = strNodeVal.Length
        Dim iCol As Integer
        If iLen < 1 Then     '未选择数据表,且未指定主节点.
            Exit Sub
        End If
        Dim isExist As Boolean
        Dim ii As Integer
        Dim tvIndexNode As TreeView
        Dim tvNode As TreeNode


        Dim tvCurNodeCol As TreeNodeCollection
        If strNodeVal(0) = String.Empty Then
            ' If the tree has no root yet, the collection stays Nothing and nothing is added.
            If Me.Nodes.Count > 0 Then tvCurNodeCol = Me.Nodes(0).Nodes

        Else
            tvCurNodeCol = Nodes
        End If

        If tvCurNodeCol Is Nothing Then
            Exit Sub
        End If

        ' Follows existing nodes by exact Text for as long as they match; a path that already
        ' exists adds nothing.
        For i As Integer = 1 To iLen - 1
            isExist = False
            ii = 0
            For Each tvCurNode As TreeNode In tvCurNodeCol
                If tvCurNode.Text = strNodeVal(i) Then
                    isExist = True '节点已经存在.
                    ' ii counts the position reached in the loop, so it indexes the same node that
                    ' matched.
                    tvCurNodeCol = tvCurNodeCol(ii).Nodes
                    Exit For
                End If
                ii = ii + 1
            Next

            If isExist = False Then

                '添加所有的孩子节点.
                tvNode = tvCurNodeCol.Add(strNodeVal(i))
                tvNode.ImageIndex = CInt(GetNodeInfo(i, 扩展属性.图标索引))
                tvNode.Tag = GetArrayValue(i, strNodeTag)
                For j As Integer = (i + 1) To iLen - 1
                    tvNode = tvNode.Nodes.Add(strNodeVal(j))
                    tvNode.ImageIndex = CInt(GetNodeInfo(j, 扩展属性.图标索引))
                    tvNode.Tag = GetArrayValue(j, strNodeTag)
                Next
                Exit For
            End If
        Next
        ' Sorting is switched on after every insert, so siblings end up ordered by text.
        Me.Sorted = True
        TopNode.Expand()

    End Sub
#End Region
#End Region
#Region "4.操作函数"
    ''' <summary>
    ''' Shows full texts as tooltips, since shortened leaves keep their full text only in
    ''' ToolTipText.
    ''' </summary>
    Public Sub CutLeafNodesText()
        If m_iDisplayTextLength <= 0 Then Exit Sub

        Me.ShowNodeToolTips = True
        Dim ary As ArrayList = GetAllLeafNode()
        For Each node As TreeNode In ary
            CutNodeText(node)
        Next
    End Sub
    Public Sub AddLeafNode(ByVal pNodes As TreeNodeCollection, ByVal pLeafNode As TreeNode)
        CutNodeText(pLeafNode)
        ' Tag(0) must convert to Integer; the type code becomes the image index, as with file and
        ' XML nodes.
        pLeafNode.ImageIndex = CInt(pLeafNode.Tag(0))
        pNodes.Add(pLeafNode)
    End Sub
    Public Sub CutNodeText(ByRef pNode As TreeNode)
        Dim strText As String = pNode.Text
        ' The full text is stored even when shortening is off; calling this again on an already
        ' shortened node copies the shortened text, so apply it once per node.
        pNode.ToolTipText = strText

        If Me.m_iDisplayTextLength <= 0 Then Exit Sub

        ' For example, with length 4 "Reports" becomes "Repo..."; texts of length 4 or less stay
        ' as they are.
        If strText.Length > Me.m_iDisplayTextLength Then
            pNode.Text = String.Format("{0}...", strText.Substring(0, Me.m_iDisplayTextLength))
        End If
    End Sub

#Region "4.2节点上下移动"
    Public Sub MoveUpNode(ByRef tvNode As TreeNode)
        MoveNode(tvNode, 移动方向.上移)
    End Sub

    Public Sub MoveDownNode(ByRef tvNode As TreeNode)

        MoveNode(tvNode, 移动方向.下移)
    End Sub
#End Region

#Region "4.3节点拖拉"
    ''' <summary>
    ''' Walks up from the target through its ancestors; if the moved node is among them the move
    ''' would put a node inside itself, so it is refused with a message.
    ''' </summary>
    Public Sub MoveTo(ByRef tvCurNode As TreeNode, ByRef tvTargetNode As TreeNode)
        Dim parent As TreeNode = tvTargetNode
        Do Until parent Is Nothing
            If tvCurNode Is parent Then
                DalteTia.MessageShow.ShowMsg("不能将一个树节点移到它自身或以下的节点中去. ", DalteTia.MessageShow.MsgStyle.None)
                Exit Sub
            End If
            parent = parent.Parent
        Loop
        ' Removal must come first, because a TreeNode can belong to only one collection; the node
        ' is added as the target's last child.
        tvCurNode.Remove()
        tvTargetNode.Nodes.Add(tvCurNode)
    End Sub
#End Region

#Region "4.4跨树查找节点"
    ''' <summary>
    ''' Builds the chain of full titles from the source node up to its root, leaf first and root
    ''' last, then looks it up in another collection.
    ''' </summary>
    Public Function FindNodeAtAnotherTree(ByVal tvSourceNode As TreeNode, ByVal tvTargetNodes As TreeNodeCollection) As TreeNode
        Dim strNodeName() As String = New String() {(tvSourceNode.ToolTipText)}
        Dim tvThisNode As TreeNode = tvSourceNode
        Do Until tvThisNode.Parent Is Nothing
            ReDim Preserve strNodeName(strNodeName.Length)
            strNodeName(strNodeName.Length - 1) = tvThisNode.Parent.ToolTipText
            tvThisNode = tvThisNode.Parent
        Loop
        Dim tvtargetNode As TreeNode = Nothing
        FindNode(strNodeName, tvTargetNodes, tvtargetNode)

        Return tvtargetNode
    End Function

    ''' <summary>
    ''' Consumes the name chain from its end (the root) one level per call, shrinking the caller's
    ''' array; the result is the deepest node matched.
    ''' </summary>
    Private Function FindNode(ByRef strNodeNames() As String, ByVal treeNodes As System.Windows.Forms.TreeNodeCollection, ByRef tvtargetNode As TreeNode) As TreeNode

        Dim tvNode As TreeNode
        For Each tvNode In treeNodes
            If tvNode.ToolTipText = strNodeNames(strNodeNames.Length - 1) Then
                tvtargetNode = tvNode
                If strNodeNames.Length > 1 Then
                    ' For a source path Root>A>B against a tree holding Root>A only, matching
                    ' stops at A and A is returned; if no root matches, the result is Nothing.
                    ReDim Preserve strNodeNames(strNodeNames.Length - 2)
                    Me.FindNode(strNodeNames, tvNode.Nodes, tvtargetNode)

                End If
                Exit For
            End If
        Next
        Return tvtargetNode
    End Function

#End Region

#Region "4.1移动权动操作"
    Private Enum 移动方向
        上移 = 0
        下移 = 1
    End Enum
    ''' <summary>
    ''' Moves a node one place within its own sibling list; nodes already first (up) or last (down)
    ''' are left alone.
    ''' </summary>
    Private Sub MoveNode(ByRef tvNode As TreeNode, ByVal action As 移动方向)
        Dim PreIndex As Integer
        Dim targetIndex As Integer
        PreIndex = tvNode.Index
        If PreIndex = 0 AndAlso action = 移动方向.上移 Then Exit Sub
        Dim tvParent As TreeNode = tvNode.Parent
        ' The node must belong to an FCTreeView, since the cast is needed to reach the root
        ' collection for nodes without a parent.
        Dim ParentTreeView As FCTreeView = CType(tvNode.TreeView, FCTreeView)
        If tvParent Is Nothing AndAlso action = 移动方向.下移 Then
            If PreIndex = ParentTreeView.Nodes.Count - 1 Then

                Exit Sub
            End If
        End If
        If tvParent IsNot Nothing AndAlso action = 移动方向.下移 Then
            If PreIndex = tvParent.Nodes.Count - 1 Then
                Exit Sub
            End If
        End If
        If action = 移动方向.上移 Then
            targetIndex = PreIndex - 1
        Else
            targetIndex = PreIndex + 1
        End If

        ' After Remove the later siblings shift left, so inserting at PreIndex+1 still lands one
        ' place lower: [a,b,c] moving b down gives [a,c,b].
        tvNode.Remove()
        If tvParent IsNot Nothing Then
            tvParent.Nodes.Insert(targetIndex, tvNode)
        Else
            ParentTreeView.Nodes.Insert(targetIndex, tvNode)
        End If
        ParentTreeView.SelectedNode = tvNode
    End Sub
#End Region
#End Region

#Region "5.1生成节点"
    ''' <summary>
    ''' Adds one node per selected row of this level's table, then recurses into the next level with
    ''' a filter built from that row, until the last GroupIndex entry.
    ''' </summary>
    Private Sub AddNodesToGroup(ByRef tvCurNode As TreeNode, ByVal index As Integer, ByVal strFilter As String)



        Dim iLen As Integer = m_iGroupIndex.Length


        Dim iCol As Integer = m_dsTreeView.Tables.Count

        Dim iTableIndex As Integer = CInt(GetNodeInfo(index, 扩展属性.表索引))


        ' A missing table index comes back as Int32.MinValue from GetArrayValue, so it fails this
        ' range check and is logged like an out-of-range one.
        If iTableIndex < 0 OrElse iTableIndex >= iCol Then
            modOutputLog.OutputLog("索引" & index & "不在数据表范围内!", Nothing)
            Exit Sub
        End If

        Dim dtTable As DataTable = m_dsTreeView.Tables(iTableIndex)
        ' An empty filter selects every row of the table.
        Dim dr() As DataRow = dtTable.Select(strFilter)


        Dim drLoop As DataRow
        Dim tvNode As TreeNode
        Dim strField As String
        Dim strText As String
        Dim strFilterField As String

        For Each drLoop In dr
            strField = CStr(GetNodeInfo(index, 扩展属性.显示值字段名称))
            ' Concatenating an empty string makes the node text a String built from the row value.
            strText = drLoop.Item(strField) & String.Empty  '节点名称.

            If tvCurNode Is Nothing Then
                tvNode = Me.Nodes.Add(strText)
            Else
                tvNode = tvCurNode.Nodes.Add(strText)
            End If

            strField = CStr(GetNodeInfo(index, 扩展属性.节点提示字段名称))

            If Not String.IsNullOrEmpty(strField) Then
                strText = drLoop(strField).ToString
                tvNode.ToolTipText = strText
            Else
                tvNode.ToolTipText = String.Empty
            End If

            ' Tag is an Object array of the non-empty value fields for this level, or Nothing when
            ' the level has no value fields.
            tvNode.Tag = GetFieldValue(CType(GetNodeInfo(index, 扩展属性.实际值字段名称), String()), drLoop)
            tvNode.ImageIndex = CInt(GetNodeInfo(index, 扩展属性.图标索引))

            ' Child levels appear only when the next level defines at least one filter field; with
            ' an empty filter no children are built for this row.
            If index < m_iGroupIndex.Length - 1 Then
                iCol = index + 1
                strFilterField = StructFilter(CType(GetNodeInfo(iCol, 扩展属性.字段筛选条件), String()), drLoop)

                If strFilterField <> String.Empty Then
                    AddNodesToGroup(tvNode, iCol, strFilterField)
                End If
            End If
        Next

        dtTable = Nothing
    End Sub

    ''' <summary>
    ''' Reads the named columns of dr in order; Nothing entries compare equal to String.Empty in VB
    ''' and are skipped along with empty names.
    ''' </summary>
    Private Function GetFieldValue(ByVal strValField As String(), ByRef dr As DataRow) As Object()
        Dim i As Integer = 0
        Dim strValue As Object() = Nothing

        If strValField Is Nothing Then Return Nothing

        For Each strTemp As String In strValField
            If strTemp <> String.Empty Then
                ReDim Preserve strValue(i)
                strValue(i) = dr.Item(strTemp)
                i += 1
            End If
        Next
        Return strValue
    End Function
    ''' <summary>
    ''' Joins one equality per non-empty field with "and", doubling single quotes for
    ''' DataTable.Select; for fields {"DeptId","Kind"} and values 5 and A'B it gives DeptId='5' and
    ''' Kind='A''B'.
    ''' </summary>
    Private Function StructFilter(ByVal strField As String(), ByRef dr As DataRow) As String
        Dim i As Integer = 0
        Dim strFilter As String = Nothing
        Dim strTemp As String
        If strField Is Nothing OrElse strField.Length = 0 Then Return String.Empty
        For Each strFieldName As String In strField
            If strFieldName <> String.Empty Then
                strTemp = String.Format("{0}='{1}'", strFieldName, dr(strFieldName).ToString.Replace("'", "''"))
                If i = 0 Then
                    strFilter = strTemp
                Else
                    strFilter = String.Format("{0} and {1}='{2}'", strFilter, strFieldName, dr(strFieldName).ToString.Replace("'", "''"))
                End If
                i += 1
            End If
        Next
        Return strFilter
    End Function

    ''' <summary>
    ''' Single-field form of the same expression, for example Kind='A''B'.
    ''' </summary>
    Private Function StructFilter(ByVal strField As String, ByRef dr As DataRow) As String

        If strField = String.Empty Then Return String.Empty

        Return strField & "='" & dr.Item(strField).ToString.Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' Returns the setting of the given kind for one level, or an empty value from GetArrayValue
    ''' when that level has none.
    ''' </summary>
    Private Function GetNodeInfo(ByVal index As Integer, ByVal strPro As 扩展属性) As Object

        Select Case strPro
            Case 扩展属性.表索引
                Return GetArrayValue(index, m_iGroupIndex)
            Case 扩展属性.实际值字段名称
                Return GetArrayValue(index, m_strValueField)
            Case 扩展属性.显示值字段名称
                Return GetArrayValue(index, m_strDisplayField)
            Case 扩展属性.图标索引
                Return GetArrayValue(index, m_iImageIndex)
            Case 扩展属性.字段筛选条件
                Return GetArrayValue(index, m_strFilterField)
            Case 扩展属性.节点提示字段名称
                Return GetArrayValue(index, m_strTipField)
            Case Else
                Return Nothing
        End Select

    End Function
#End Region

#Region "5.2提取扩展属性信息"
    ''' <summary>
    ''' An out-of-range level yields String.Empty instead of an exception.
    ''' </summary>
    Private Function GetArrayValue(ByVal index As Integer, ByVal strVal As String()) As String
        If strVal Is Nothing OrElse index < 0 OrElse index >= strVal.Length Then
            Return String.Empty
        Else
            Return strVal(index)
        End If
    End Function
    Private Function GetArrayValue(ByVal index As Integer, ByVal strVal As Object(,)) As Object()
        If strVal Is Nothing OrElse index < 0 OrElse index >= strVal.GetLength(0) Then
            Return Nothing
        Else
            Dim iCol As Integer = strVal.GetUpperBound(1) + 1
            ' VB sizes arrays by upper bound, so the result has one slot more than the row has
            ' columns and that last slot stays Nothing.
            Dim strValue As Object() = New Object(iCol) {}
            For i As Integer = 0 To iCol - 1
                strValue(i) = strVal(index, i)
            Next
            Return strValue
        End If
    End Function

    Private Function GetArrayValue(ByVal index As Integer, ByVal strVal As String(,)) As String()
        If strVal Is Nothing OrElse index < 0 OrElse index >= strVal.GetLength(0) Then
            Return Nothing
        Else
            Dim iCol As Integer = strVal.GetUpperBound(1) + 1
            ' Same extra trailing slot; callers skip it because Nothing equals String.Empty in VB
            ' string comparisons.
            Dim strValue As String() = New String(iCol) {}
            For i As Integer = 0 To iCol - 1
                strValue(i) = strVal(index, i)
            Next
            Return strValue
        End If
    End Function
    ''' <summary>
    ''' Int32.MinValue marks a missing level, which callers such as the table range check treat as
    ''' invalid.
    ''' </summary>
    Private Function GetArrayValue(ByVal index As Integer, ByVal strVal As Integer()) As Integer
        If strVal Is Nothing OrElse index < 0 OrElse index >= strVal.Length Then
            Return Int32.MinValue
        Else
            Return strVal(index)
        End If
    End Function

#End Region

#Region "6.判断是否为叶节点"
    Public Function IsLeafNode() As Boolean

        Return Me.IsLeafNode(Me.SelectedNode)

    End Function
    '当子节点都为空时,为叶节点.
    Public Function IsLeafNode(ByRef node As TreeNode) As Boolean
        ' Nothing is never a leaf; any node without a first child is.
        If Not node Is Nothing Then
            If node.FirstNode Is Nothing Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region
#Region "7.0选中事件"
    ''' <summary>
    ''' Only with checkboxes off: every node is reset to the unselected colour before the new
    ''' selection is coloured.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If Me.CheckBoxes = False Then
            SetAllNodeWhite(Me.Nodes)

            ZALRETO.ZALRETOCommon.SetSelectedColor(e.Node)
        End If

        MyBase.OnAfterSelect(e)
    End Sub

    ''' <summary>
    ''' Colours the selected node and unselected ones, descending only into nodes that are not
    ''' selected.
    ''' </summary>
    Private Sub SetSelNodeColor(ByRef mainNodes As TreeNodeCollection)

        For Each tvNode As TreeNode In mainNodes


            If tvNode.IsSelected Then
                ZALRETO.ZALRETOCommon.SetSelectedColor(tvNode)
            Else
                ZALRETO.ZALRETOCommon.SetUnSelectedColor(tvNode)
                If tvNode.FirstNode IsNot Nothing Then
                    SetSelNodeColor(tvNode.Nodes)

                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Recurses through every node that has children, so the whole tree is reset.
    ''' </summary>
    Private Sub SetAllNodeWhite(ByRef mainNodes As TreeNodeCollection)

        For Each tvNode As TreeNode In mainNodes

            ZALRETO.ZALRETOCommon.SetUnSelectedColor(tvNode)
            If Not IsLeafNode(tvNode) Then
                SetAllNodeWhite(tvNode.Nodes)
            End If

        Next
    End Sub


#End Region

#Region "7.复选事件"
#Region "7.2选中事件"
    ''' <summary>
    ''' Only mouse checks propagate; checks set from code arrive with TreeViewAction.Unknown, so the
    ''' changes CheckChildNodes makes do not run this logic again.
    ''' </summary>
    Protected Overrides Sub OnAfterCheck(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        '选中事件.
        If e.Action = TreeViewAction.ByMouse Then

            Dim tvNode As TreeNode = e.Node
            Dim isChked As Boolean = tvNode.Checked

            If Not Me.IsLeafNode(tvNode) AndAlso m_bChChild Then
                Me.CheckChildNodes(tvNode, isChked)
            Else '子节点不改变.
                tvNode.Checked = isChked
            End If
        End If
        MyBase.OnAfterCheck(e)
    End Sub
#End Region
#Region "7.1子节点的选择与父节点一致"
    ''' <summary>
    ''' Sets every descendant to the parent's state, recursing through nodes that have children.
    ''' </summary>
    Private Sub CheckChildNodes(ByRef node As TreeNode, ByVal bChk As Boolean)
        For Each tvNode As TreeNode In node.Nodes
            If IsLeafNode(tvNode) Then
                tvNode.Checked = bChk
            Else
                tvNode.Checked = bChk
                CheckChildNodes(tvNode, bChk)
            End If
        Next
    End Sub
#End Region

#Region "7.4获取已选中节点并赋值到ArrayList"
    Private Function GetChkNodes() As ArrayList
        Dim NodeCol As New ArrayList
        GetChkNodes(NodeCol, Me.Nodes)
        Return NodeCol
    End Function

    ''' <summary>
    ''' Collects checked leaves depth-first; checked nodes that have children are not collected.
    ''' </summary>
    Private Sub GetChkNodes(ByRef nodeCol As ArrayList, ByRef nodeSelCol As TreeNodeCollection)
        For Each tvNode As TreeNode In nodeSelCol
            If IsLeafNode(tvNode) Then
                If tvNode.Checked Then
                    nodeCol.Add(tvNode)
                End If
            Else
                GetChkNodes(nodeCol, tvNode.Nodes)
            End If
        Next
    End Sub
#End Region

#Region "7.3获取子节点的最根节点"
    ''' <summary>
    ''' Returns the root of the node's branch; the node itself when it has no parent.
    ''' </summary>
    Private Function GetTopParent(ByVal node As TreeNode) As TreeNode
        If node.Parent Is Nothing Then
            Return node
        Else
            Return GetTopParent(node.Parent)
        End If
    End Function
#End Region
#End Region

#Region "8.右键菜单"
#Region "8.01是否显示右键菜单"
    Private m_bShowPopMenu As Boolean = False
    Public Property ShowPopMenu() As Boolean
        Get
            Return m_bShowPopMenu
        End Get
        Set(ByVal Value As Boolean)
            m_bShowPopMenu = Value
        End Set
    End Property
#End Region
#Region "8.02显示弹出式菜单"
    ''' <summary>
    ''' A right click first selects the node under the cursor, since the base TreeView does not
    ''' select on right click.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then '显示右建的节点.
            Dim treeNode As TreeNode = Me.GetNodeAt(e.X, e.Y)
            If Not treeNode Is Nothing Then
                Me.SelectedNode = treeNode
            End If
        End If
        If m_bShowPopMenu AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
            ' A new one-item menu is built on each right click when ShowPopMenu is True.
            Dim tvPopMenu As New ContextMenu
            Dim tvMItem As New MenuItem("查询定位(&F)...", New EventHandler(AddressOf ColSetMenuClick))

            tvPopMenu.MenuItems.Add(tvMItem)
            '弹出式菜单的显示地点 
            tvPopMenu.Show(Me, Me.PointToClient(MousePosition))
        End If
        MyBase.OnMouseUp(e)
    End Sub
    Private Sub ColSetMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mnuItem As MenuItem = CType(sender, MenuItem)
        Dim strCaption As String = mnuItem.Text
        ' Dispatch is by caption, so the text here must match the menu item text exactly.
        Select Case strCaption
            Case "查询定位(&F)..."
                Dim frmTVSearPosi As New FrmTV查询定位
                With frmTVSearPosi
                    .SearchCtl = Me
                    Dim ownerForm As Form
                    ' The control must sit on a Form, since the top-level control is cast
                    ' directly; the search window is shown non-modally with this tree as
                    ' SearchCtl.
                    ownerForm = DirectCast(Me.TopLevelControl, Form)
                    .Owner = ownerForm
                    .Show()
                End With

        End Select
    End Sub
#End Region
#End Region

#Region "9.设置过滤条件"
#Region "9.1过滤控件属性设置"
    Public Enum 数据绑定类型
        CheckedListBox = 0
        ComboBox = 1
        ListBox = 2
    End Enum

    ''' <summary>
    ''' WithEvents lets SelectionChangeCommitted on the assigned combo rebuild the tree.
    ''' </summary>
    Private WithEvents m_cboFilter As ComboBox

    Public Property FilterCombox() As ComboBox
        Get
            Return Me.m_cboFilter
        End Get
        Set(ByVal Value As ComboBox)
            Me.m_cboFilter = Value
            If Value IsNot Nothing Then
                ' A combo with one item or none is disabled, as there is nothing to choose
                ' between.
                Me.m_cboFilter.Enabled = Value.Items.Count > 1
            End If

        End Set
    End Property
#End Region

#Region "9.3添加'显示全部'过滤选项"
    ''' <summary>
    ''' Both the text of the added row and the marker BindByCboFilter compares against to skip
    ''' filtering.
    ''' </summary>
    Private Const AllData As String = "显示全部"
    Private Function GetComboxDataSource() As DataTable
        Return CType(clsDataSource.GetDesDataSrc(Me.m_cboFilter.DataSource, clsDataSource.数据源.数据表), DataTable)
    End Function

    Private m_bExpandAfterFilter As Boolean = True
    Public Property ExpandAfterFilter() As Boolean
        Get
            Return Me.m_bExpandAfterFilter
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bExpandAfterFilter = Value
        End Set
    End Property
#Region "9.3.1添加记录"
    ''' <summary>
    ''' Returns True without changes when the combo is disabled; fails with a warning when there is
    ''' no combo or its data source cannot be read as a DataTable.
    ''' </summary>
    Public Function AddAllDataRow() As Boolean
        If Me.m_cboFilter Is Nothing OrElse Me.m_cboFilter.Enabled Then
            Dim dt As DataTable = If(Me.m_cboFilter Is Nothing, Nothing, Me.GetComboxDataSource())
            If Not (m_cboFilter Is Nothing OrElse dt Is Nothing) Then
                ' The new row is inserted into the combo's own table, so it shows as the first
                ' item and is selected.
                dt.Rows.InsertAt(dt.NewRow, 0)
                dt.Rows(0).Item(Me.m_cboFilter.DisplayMember) = FCTreeView.AllData
                Me.m_cboFilter.SelectedIndex = 0
                Return True
            Else
                m_sLastError.Type = DalteTia.LogModule.消息类型.Warnning
                m_sLastError.Message = "下拉框未初始化!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
        Else
            Return True
        End If
    End Function
#End Region
#End Region

#Region "9.4执行过滤器"
    Private Function BindByCboFilter() As Boolean
        Try
            ' Always starts from the unfiltered snapshot, so each selection replaces the previous
            ' filter.
            Dim dsTemp As DataSet = Me.m_dsTreeViewOri.Copy()

            ''===>单点清除行
            If Me.m_cboFilter.SelectedItem IsNot Nothing AndAlso Me.m_cboFilter.Text <> FCTreeView.AllData Then
                Dim strFilterVal As String = Me.m_cboFilter.SelectedValue.ToString
                Dim strFilterFld As String = Me.m_cboFilter.ValueMember
                Dim strFilterStru As String = String.Empty
                Dim strTemp As String = String.Empty
                Dim dtCombox As DataTable = Me.GetComboxDataSource

                ' Quoting follows the ValueMember column's type in the combo's table: ValueMember
                ' DeptId with value 5 gives DeptId<>5, a string value A'B gives DeptId<>'A''B'.
                If dtCombox.Columns(strFilterFld).DataType Is GetType(String) Then
                    strTemp = "{0}<>'{1}'"
                Else
                    strTemp = "{0}<>{1}"
                End If

                strFilterStru = String.Format(strTemp, strFilterFld, strFilterVal.Replace("'", "''"))

                ' The expression goes to clsDataSource.DeleteFilterRow only for tables that
                ' contain the ValueMember column; other tables are kept whole.
                For Each dtTemp As DataTable In dsTemp.Tables
                    If dtTemp.Columns.Contains(strFilterFld) Then
                        clsDataSource.DeleteFilterRow(dtTemp, strFilterStru, True)
                    End If
                Next
            End If

            With Me

                ' The snapshot already exists, so this assignment leaves OriDataSource unfiltered.
                .DataSource = dsTemp
                .Nodes.Clear()
                .Initial()
                ' Otherwise a tree with a single root still has that root opened.
                If m_bExpandAfterFilter Then
                    .ExpandAll2()
                ElseIf .Nodes.Count = 1 Then
                    .Nodes(0).Expand()
                End If
            End With

            Return True
        Catch ex As System.Exception
            Me.m_sLastError.Type = LogModule.消息类型.Infor
            Me.m_sLastError.Message = "绑定出现异常!"
            Me.m_sLastError.DetailMsg = ex

            Return False

        End Try
    End Function


    ''' <summary>
    ''' Raised only for user-committed changes, so setting SelectedIndex in code does not rebuild
    ''' the tree.
    ''' </summary>
    Private Sub m_cboFilter_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_cboFilter.SelectionChangeCommitted

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If Not Me.BindByCboFilter() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region
#End Region
End Class
