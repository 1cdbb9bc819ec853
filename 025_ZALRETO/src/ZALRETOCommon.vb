' Shared colors and helpers for marking tree nodes and list view items as selected or unselected,
' and for describing what a control or grid column is bound to. The color fields are public and
' writable, so changing one changes the result of every later color call.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data

Public Module ZALRETOCommon
    Public ListViewWidthFile As String
    Public BACKCOLOR As Color = Color.White
    Public FORECOLOR As Color = Color.Black
    Public SELECTBACKCOLOR As Color = Color.FromArgb(51, 94, 168)
    Public SELECTFORECOLOR As Color = Color.White
    Public UNSELECTBACKCOLOR As Color = Color.White
    Public UNSELECTFORECOLOR As Color = Color.Black

    Public ALTERNATINGBACKCOLOR As Color = Color.FromArgb(228, 228, 228)

    Public IsDeveloper As Boolean = False

    ''' <summary>
    ''' Only TreeNode and ListViewItem objects are recolored; any other object, or Nothing, is left
    ''' alone.
    ''' </summary>
    Public Sub SetSelectedColor(ByRef ctl As Object)
        If TypeOf ctl Is TreeNode Then
            With CType(ctl, TreeNode)
                .BackColor = SELECTBACKCOLOR
                .ForeColor = SELECTFORECOLOR
            End With
        ElseIf TypeOf ctl Is ListViewItem Then
            With CType(ctl, ListViewItem)
                .BackColor = SELECTBACKCOLOR
                .ForeColor = SELECTFORECOLOR
            End With
        End If
    End Sub

    ''' <summary>
    ''' Follows the same type rules as SetSelectedColor but restores the unselected colors.
    ''' </summary>
    Public Sub SetUnSelectedColor(ByRef ctl As Object)
        If TypeOf ctl Is TreeNode Then
            With CType(ctl, TreeNode)
                .BackColor = UNSELECTBACKCOLOR
                .ForeColor = UNSELECTFORECOLOR
            End With
        ElseIf TypeOf ctl Is ListViewItem Then
            With CType(ctl, ListViewItem)
                .BackColor = UNSELECTBACKCOLOR
                .ForeColor = UNSELECTFORECOLOR
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns lines joined by CrLf. For a Control, only its first binding is described, giving its
    ''' table, field and bound property. A column style or grid view column gives its table and
    ''' field. A column with an empty field name gives only the not-bound message, and any other
    ''' object gives an empty string.
    ''' </summary>
    Public Function GetCtrlDevInfo(ByRef obj As Object) As String
        Dim strReturn As String = String.Empty
        Dim strNotBingding As String = "未绑定任何字段!"
        If TypeOf obj Is Control Then
            Dim ctl As Control = CType(obj, Control)
            strReturn = String.Format("控件名称:{0}", ctl.Name)
            If (ctl.DataBindings.Count > 0) Then
                Dim cb As Binding = ctl.DataBindings(0)
                strReturn = strReturn + vbCrLf + String.Format("绑定表名:{0}", GetTableName(cb.DataSource))
                strReturn = strReturn + vbCrLf + String.Format("绑定字段:{0}", cb.BindingMemberInfo.BindingField)
                strReturn = strReturn + vbCrLf + String.Format("绑定属性:{0}", cb.PropertyName)
            Else
                strReturn = strReturn + vbCrLf + strNotBingding
            End If
        ElseIf TypeOf obj Is DataGridColumnStyle Then
            Dim dgcs As DataGridColumnStyle = CType(obj, DataGridColumnStyle)
            Dim dataField As String = dgcs.MappingName
            If Not String.IsNullOrEmpty(dataField) Then
                ' The table name comes from the owning grid's DataSource, so the column style must
                ' already be in a table style that is attached to a grid.
                strReturn = String.Format("绑定表名:{0}", GetTableName(dgcs.DataGridTableStyle.DataGrid.DataSource))
                strReturn = strReturn + vbCrLf + String.Format("绑定字段:{0}", dataField)
            Else
                strReturn = strNotBingding
            End If
        ElseIf TypeOf obj Is DataGridViewColumn Then
            Dim dgvc As DataGridViewColumn = CType(obj, DataGridViewColumn)
            Dim dataField As String = dgvc.DataPropertyName
            If Not String.IsNullOrEmpty(dataField) Then
                ' Likewise, the column must already belong to a DataGridView here.
                strReturn = String.Format("绑定表名:{0}", GetTableName(dgvc.DataGridView.DataSource))
                strReturn = strReturn + vbCrLf + String.Format("绑定字段:{0}", dataField)
            Else
                strReturn = strNotBingding
            End If
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' A DataView gives its table's name. Any other source, such as a DataTable, gives its full
    ''' type name, for example System.Data.DataTable.
    ''' </summary>
    Private Function GetTableName(ByVal pDS As Object) As String
        Dim strReturn As String = String.Empty
        If pDS Is Nothing Then
            strReturn = "数据源为空"
        ElseIf TypeOf pDS Is DataView Then
            strReturn = CType(pDS, DataView).Table.TableName
        Else
            strReturn = pDS.GetType.ToString()
        End If
        Return strReturn
    End Function
End Module
