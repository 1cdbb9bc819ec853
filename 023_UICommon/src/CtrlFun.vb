' Shared helpers for Windows Forms controls: filling combo boxes from data views or tables,
' switching a control tree between editable and read-only, finding and copying controls, embedding
' forms in containers, capturing parts of the screen, and small layout utilities. The combo box
' overloads all end in the single-view BindofComboBox or AddItem2ComboBox. The table and array
' overloads only convert their input to views or loop over it. Those two single-view methods catch
' exceptions, log them through OutputLog, store the message in the shared last-error field and
' return False. Control-tree helpers recurse through Controls collections, and screen capture runs
' a GDI device-context sequence that frees its handles before returning a managed Bitmap.
Imports DalteTia.WinAPIFun
Imports DalteTia
''' <summary>
''' 窗体控件的常用方法类
''' </summary>
''' <remarks></remarks>
Public Class CtrlFun
#Region "copy屏幕"
    ''' <summary>
    ''' Raster operation passed to BitBlt in PrintScreen.
    ''' </summary>
    Private Const SRCCOPY As Integer = 13369376
    ''' <summary>
    ''' GDI and user32 cleanup calls PrintScreen uses to free the bitmap, memory DC and screen DC it
    ''' obtains.
    ''' </summary>
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Private Declare Function DeleteDC Lib "gdi32" (ByVal hDC As Integer) As Integer
    Private Declare Function ReleaseDC Lib "user32" (ByVal hWnd As Integer, ByVal hDC As Integer) As Integer
#End Region
#Region "成员变量"
    ''' <summary>
    ''' Shared by every caller and instance; only failure paths write it and nothing clears it, so
    ''' it keeps the most recent failure even after later successful calls.
    ''' </summary>
    Private Shared m_strLastError As String
#End Region
#Region "只读属性"
    ''' <summary>
    ''' [只读属性]获取最近一次执行出错的异常描述
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastError() As String
        Get
            ' Instance property over a shared field, so any CtrlFun instance reports the same last
            ' error.
            Return m_strLastError
        End Get
    End Property
#End Region
#Region "将ComboBox控件增加项或DataBinding至相应的DataView或者DataTable, 并设置成默认值，若更新不设置次默认值将出错，UI controlsDataBinding 至DataView时默认值为-1，动态增加时默认为0"
    ''' <summary>
    ''' [保护类]设置组合控件的默认值，其默认值被设置为第一个（SelectedIndex=0, DataView，Item.Count >0)
    ''' </summary>
    ''' <param name="combo"></param>
    ''' <remarks></remarks>
    Private Shared Sub SelDefComboBox(ByRef combo As ComboBox)
        ' An empty list is left without a selection; otherwise the first item becomes current so a
        ' freshly bound or filled combo never starts with nothing selected.
        If combo.Items.Count > 0 Then
            combo.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' [工具方法]将表的编号和名称创建组合控件的DataBinding, 并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="combo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BindofComboBox(ByVal dt As DataTable, ByRef combo As ComboBox) As Boolean
        ' Uses the default column names with MC shown and DM as the value, and always rebinds.
        Return BindofComboBox(dt, combo, New String() {"MC", "DM"}, True)
    End Function
    ''' <summary>
    ''' [工具方法]将表的编号和名称创建组合控件的DataBinding, 并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dv"></param>
    ''' <param name="combo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BindofComboBox(ByVal dv As DataView, ByRef combo As ComboBox) As Boolean
        ' Same defaults as the table overload: MC displayed, DM as value, rebinding forced.
        Return BindofComboBox(dv, combo, New String() {"MC", "DM"}, True)
    End Function
    ''' <summary>
    ''' [公开]将表的strMember中指定字段创建组合控件的DataBinding, [0]表示名称, [1]表示编号, 并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="combo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BindofComboBox(ByVal dt As DataTable, ByRef combo As ComboBox, ByVal strMember() As String, ByVal bReBind As Boolean) As Boolean
        ' Binds to the default view of a copy, so later changes, sorting or filtering of the
        ' caller's table do not reach the combo and vice versa.
        Return BindofComboBox(dt.Copy.DefaultView, combo, strMember, bReBind)
    End Function
    ''' <summary>
    ''' [公开]将视图的strMember中指定字段创建组合控件的DataBinding, [0]表示名称, [1]表示编号, 并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dv"></param>
    ''' <param name="combo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BindofComboBox(ByVal dv As DataView, ByRef combo As ComboBox, ByVal strMembers() As String, ByVal bReBind As Boolean) As Boolean
        Try
            ' With bReBind False an already bound combo is left untouched and counts as success,
            ' so repeated calls are cheap when the data has not changed.
            If combo.DataSource IsNot Nothing AndAlso Not bReBind Then
                Return True
            End If
            ' A null view is reported as a failure instead of clearing the combo's current
            ' binding.
            If dv Is Nothing Then
                OutputLog("数据源为空!", Nothing)
                m_strLastError = "数据源为空!"
                Return False
            End If
            With combo
                .DataSource = Nothing '绑定前先设置成空, 否则ComboBoxControl绑定时不更换数据显示
                .DropDownStyle = ComboBoxStyle.DropDownList
                ' strMembers(0) is the displayed column and strMembers(1) the value column; an
                ' array shorter than two throws and is caught below as a failure.
                .DisplayMember = strMembers(0)
                ' Both member names are set while DataSource is Nothing, so the new view is
                ' attached once with its display and value columns already in place.
                .ValueMember = strMembers(1)
                .DataSource = dv
            End With
            SelDefComboBox(combo)
            Return True
        Catch ex As Exception
            ' Any failure, such as a column name missing from the view, is logged and recorded in
            ' the shared last-error field instead of propagating.
            OutputLog(ex, Nothing)
            m_strLastError = ex.ToString
            Return False
        End Try
    End Function
    ''' <summary>
    ''' [公开]将指定字段创建批量组合控件的DataBinding, 并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dvs"></param>
    ''' <param name="combos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BindofComboBox(ByRef dvs() As DataView, ByRef combos() As ComboBox, ByVal strMembers() As String, ByVal bReBind As Boolean) As Boolean
        ' Pairs views and combos by index; combos must have at least as many entries as dvs, and
        ' extra combos are ignored.
        Dim bReturn As Boolean = True
        For i As Integer = 0 To dvs.Length - 1
            ' A failure does not stop the loop, so the remaining combos are still bound; the
            ' result is False if any one failed, and LastError holds the last failure.
            If Not BindofComboBox(dvs(i), combos(i), strMembers, bReBind) Then
                bReturn = False
            End If
        Next
        Return bReturn
    End Function
    ''' <summary>
    ''' [公开]将指定字段创建批量组合控件的DataBinding, 并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dts"></param>
    ''' <param name="combos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BindofComboBox(ByRef dts() As DataTable, ByRef combos() As ComboBox, ByVal strMembers() As String, ByVal bReBind As Boolean) As Boolean
        Dim dvs(dts.Length - 1) As DataView
        For i As Integer = 0 To dvs.Length - 1
            ' Each table is copied before taking its view, matching the single-table overload.
            dvs(i) = dts(i).Copy.DefaultView
        Next
        Return BindofComboBox(dvs, combos, strMembers, bReBind)
    End Function
    ''' <summary>
    ''' [公开]为组合控件动态增加项, 根据DataView中的strMember字段，并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dv"></param>
    ''' <param name="combo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddItem2ComboBox(ByVal dv As DataView, ByRef combo As ComboBox, ByVal bRebind As Boolean, ByVal strMember As String) As Boolean
        Try
            ' The guard checks DataSource, which this method never sets, so combos filled only
            ' through this method are refilled on every call.
            If combo.DataSource IsNot Nothing AndAlso Not bRebind Then
                Return True
            End If
            If dv Is Nothing Then
                OutputLog("数据源为空!", Nothing)
                m_strLastError = "数据源为空!"
                Return False
            End If
            With dv
                ' BeginUpdate/EndUpdate suppress repainting while items are added one by one; the
                ' Finally ensures the combo is redrawn even if a row lookup throws.
                combo.BeginUpdate()
                Try
                    combo.Items.Clear()
                    For i As Integer = 0 To .Count - 1
                        ' Only the string form of the named column is stored, so the combo holds
                        ' text items with no link back to the row; a null value becomes an empty
                        ' string.
                        combo.Items.Add(dv(i)(strMember).ToString)
                    Next
                Finally
                    combo.EndUpdate()
                End Try
            End With
            SelDefComboBox(combo)
            Return True
        Catch ex As Exception
            OutputLog(ex, Nothing)
            m_strLastError = ex.ToString
            Return False
        End Try
    End Function
    ''' <summary>
    ''' [公开]为组合控件动态增加项, 根据DataTable中的strMember字段，并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="combo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddItem2ComboBox(ByVal dt As DataTable, ByRef combo As ComboBox, ByVal bRebind As Boolean, ByVal strMember As String) As Boolean
        ' Unlike the table overload of BindofComboBox and the table-array overload here, this uses
        ' the table's own default view without copying it.
        Return AddItem2ComboBox(dt.DefaultView, combo, bRebind, strMember)
    End Function
    ''' <summary>
    ''' [公开]为批量组合控件动态增加项, 根据DataTable中的strMember字段，并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dts"></param>
    ''' <param name="combos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddItem2ComboBox(ByVal dts As DataTable(), ByRef combos As ComboBox(), ByVal bRebind As Boolean, ByVal strMember As String) As Boolean
        ' The array overload copies each table before taking its view.
        Dim dvs(dts.Length - 1) As DataView
        For i As Integer = 0 To dvs.Length - 1
            dvs(i) = dts(i).Copy.DefaultView
        Next
        Return AddItem2ComboBox(dvs, combos, bRebind, strMember)
    End Function
    ''' <summary>
    ''' [公开]为批量组合控件动态增加项, 根据DataView中的strMember字段，并将组合控件的默认值设置为第一个
    ''' </summary>
    ''' <param name="dvs"></param>
    ''' <param name="combos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddItem2ComboBox(ByVal dvs As DataView(), ByRef combos As ComboBox(), ByVal bRebind As Boolean, ByVal strMember As String) As Boolean
        ' Pairs views and combos by index; one failure marks the result False without stopping the
        ' remaining combos.
        Dim bReturn As Boolean = True
        For i As Integer = 0 To dvs.Length - 1
            If Not AddItem2ComboBox(dvs(i), combos(i), bRebind, strMember) Then
                bReturn = False
            End If
        Next
        Return bReturn
    End Function
#End Region
#Region "设置基本控件属性"
    ''' <summary>
    ''' Walks the direct children of ctl and recurses into containers; containers themselves are not
    ''' disabled. Text boxes, rich text boxes and both grid types become read-only instead of
    ''' disabled, labels are always enabled, and other leaf controls get Enabled = bstau. With
    ''' backColorVer "2" a read-only editor is painted white, but recursive calls pass "1", so only
    ''' direct children get white. For bstau False and "2", a TextBox directly in ctl becomes
    ''' read-only and white, while one inside a Panel only becomes read-only.
    ''' </summary>
    Public Shared Sub SetCtlEnable(ByRef ctl As Control, ByVal bstau As Boolean, Optional ByVal backColorVer As String = "1")
        For Each child As Control In ctl.Controls
            If TypeOf (child) Is GroupBox Then
                SetCtlEnable(child, bstau, "1")
            ElseIf TypeOf (child) Is Panel Then
                SetCtlEnable(child, bstau, "1")
            ElseIf TypeOf (child) Is TextBox Then
                CType(child, TextBox).ReadOnly = Not bstau
                If CType(child, TextBox).ReadOnly AndAlso backColorVer = "2" Then
                    CType(child, TextBox).BackColor = Color.White
                End If
            ElseIf TypeOf (child) Is RichTextBox Then
                CType(child, RichTextBox).ReadOnly = Not bstau
                If CType(child, RichTextBox).ReadOnly AndAlso backColorVer = "2" Then
                    CType(child, RichTextBox).BackColor = Color.White
                End If
            ElseIf TypeOf (child) Is DataGrid Then
                CType(child, DataGrid).ReadOnly = Not bstau
                If CType(child, DataGrid).ReadOnly AndAlso backColorVer = "2" Then
                    CType(child, DataGrid).BackColor = Color.White
                End If
            ElseIf TypeOf (child) Is DataGridView Then
                CType(child, DataGridView).ReadOnly = Not bstau
                If CType(child, DataGridView).ReadOnly AndAlso backColorVer = "2" Then
                    CType(child, DataGridView).BackgroundColor = Color.White
                End If
            ElseIf TypeOf (child) Is Label Then
                CType(child, Label).Enabled = True
            ElseIf child.Controls IsNot Nothing AndAlso child.Controls.Count > 0 Then
                SetCtlEnable(child, bstau, "1")
            Else
                child.Enabled = bstau
            End If
        Next
    End Sub
#End Region
#Region "设置窗体相关属性"
    Public Enum 窗体缩放
        放大 = 0
        缩小 = 1
        固定 = 2
        任何 = 3
        全屏 = 4
    End Enum
    ''' <summary>
    ''' Each mode works from the form's current size: the default sets MinimumSize so the form can
    ''' only grow, the shrink mode sets MaximumSize, the fixed mode sets both, the any mode only
    ''' makes the border sizable, and the full-screen mode maximizes the window. Call it after the
    ''' form has its intended size.
    ''' </summary>
    Public Shared Sub SetFormZoom(ByRef frm As Form, Optional ByVal iType As 窗体缩放 = 窗体缩放.放大)
        Select Case iType
            Case 窗体缩放.任何
                frm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Case 窗体缩放.固定
                '固定窗体的尺寸
                frm.MinimumSize = frm.Size
                frm.MaximumSize = frm.Size
            Case 窗体缩放.放大
                frm.MinimumSize = frm.Size
            Case 窗体缩放.缩小
                frm.MaximumSize = frm.Size
            Case 窗体缩放.全屏
                frm.WindowState = FormWindowState.Maximized
        End Select
    End Sub
#End Region
#Region "清除Dataset的DataBinding"
    ''' <summary>
    ''' Removes every binding from each control; a null array entry throws.
    ''' </summary>
    Public Shared Sub ClearDataBildings(ByVal sControl() As Control)
        For i As Integer = 0 To sControl.Length - 1
            sControl(i).DataBindings.Clear()
        Next
    End Sub
#End Region
#Region "复制Control的外观和属性到另一个"
    ''' <summary>
    ''' 控件的属性集合
    ''' 可以根据自己的需要进行调整
    ''' 如果属性包含不能写入项（ReadOnly）
    ''' 对数据绑定的影响尚未确认
    ''' </summary>
    Private Shared ReadOnly propertyAttributes() As System.Attribute = { _
                    System.ComponentModel.DesignOnlyAttribute.No _
                        }
    ''' <summary>
    ''' 拷贝控件属性(浅拷贝)
    ''' 仅适用于值类型属性，拷贝后两个控件依然引用
    ''' 相同的引用类型
    ''' </summary>
    ''' <param name="ctrlSource">用作属性复制源的控件</param>
    ''' <param name="ctrlDest">将被赋于属性的控件</param>
    ''' <remarks></remarks>
    Public Shared Sub CopyCtrolProperty(ByVal ctrlSource As Control, _
                       ByVal ctrlDest As Control)
        ' Copies only properties whose ShouldSerializeValue is True, that is, those set away from
        ' their default on the source. Properties whose serialization visibility is Hidden are
        ' skipped.
        Dim src As System.ComponentModel.PropertyDescriptorCollection = _
            System.ComponentModel.TypeDescriptor.GetProperties(ctrlSource, propertyAttributes)
        For Each p As System.ComponentModel.PropertyDescriptor In src
            If p.ShouldSerializeValue(ctrlSource) Then
                Dim propertyAttr As _
                            System.ComponentModel.DesignerSerializationVisibilityAttribute = _
                        p.Attributes( _
                            GetType(System.ComponentModel.DesignerSerializationVisibilityAttribute))
                Select Case (propertyAttr.Visibility)
                    ' Content properties are collections or sub-objects whose contents, not the
                    ' reference, carry the value.
                    Case System.ComponentModel.DesignerSerializationVisibility.Content
                        Dim v1 As Object, v2 As Object
                        v1 = p.GetValue(ctrlSource)
                        v2 = p.GetValue(ctrlDest)
                        '将IList对待
                        If TypeOf (v1) Is System.Collections.IList Then
                            Dim newVal As Object
                            For Each Val As Object In DirectCast(v1, System.Collections.IEnumerable)
                                Dim t As Type = Val.GetType
                                Dim interfaceT As Type = _
                                    t.GetInterface("ICloneable", True)
                                Dim ICopy As ICloneable
                                If Not interfaceT Is Nothing Then
                                    ICopy = DirectCast(Val, ICloneable)
                                    newVal = ICopy.Clone
                                Else
                                    newVal = Val
                                End If
                                DirectCast(v2, System.Collections.IList).Add(newVal)
                            Next
                            p.SetValue(ctrlDest, v2)
                        Else
                            ' A content value that is not a list is assigned by reference, so both
                            ' controls share the same object.
                            p.SetValue(ctrlDest, _
                            p.GetValue(ctrlSource))
                        End If
                    Case System.ComponentModel.DesignerSerializationVisibility.Visible
                        p.SetValue(ctrlDest, _
                            p.GetValue(ctrlSource))
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' 实例化一个和提供的控件相同类型的控件，并复制外观和属性
    ''' </summary>
    ''' <param name="ctrlOld">复制源</param>
    ''' <returns>新创建的控件</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCopyControl(ByVal ctrlOld As Control) As Control
        ' The control's type needs a public parameterless constructor for Activator.CreateInstance
        ' to succeed.
        Dim t As Type = ctrlOld.GetType
        Dim ctrlNew As Control = Activator.CreateInstance(t)
        ' Only serializable, non-default properties are carried over, so events and child controls
        ' are not copied.
        CopyCtrolProperty(ctrlOld, ctrlNew)
        Return ctrlNew
    End Function
#End Region
#Region "按名称得到容器中的某一控件，不查找子Controls"
    ''' <summary>
    ''' Searches only the given collection with a case-sensitive exact match and returns the first
    ''' hit, or Nothing.
    ''' </summary>
    Public Shared Function GetChildControlByName(ByVal Controls As Control.ControlCollection, ByVal sName As String) As Control
        Dim ctl As Control
        For Each ctl In Controls
            If ctl.Name = sName Then
                Return ctl
            End If
        Next
        Return Nothing
    End Function
#End Region
#Region "查找容器中的第一个指定类型的控件"
    ''' <summary>
    ''' Depth-first search returning the first control whose type is exactly pType; derived types do
    ''' not match. It only descends into Form, GroupBox and Panel and types derived from them. A
    ''' matching container is returned before its children are searched.
    ''' </summary>
    Public Shared Function GetFirstTypeControl(ByRef ctl As Control, ByVal pType As Type) As Control
        Dim ctlReturn As Control
        For Each child As Control In ctl.Controls
            If child.GetType() Is pType Then
                Return child
            End If
            If TypeOf (child) Is Form OrElse TypeOf (child) Is GroupBox OrElse TypeOf (child) Is Panel Then
                ctlReturn = GetFirstTypeControl(child, pType)
                If ctlReturn IsNot Nothing Then
                    Return ctlReturn
                End If
            End If
        Next
        Return Nothing
    End Function
#End Region
#Region "按名称得到某一窗体中的某一控件"
    ''' <summary>
    ''' Depth-first, case-insensitive search by Name that descends into any child with children, so
    ''' a match in an earlier branch wins over a shallower one in a later branch; returns Nothing if
    ''' nothing matches.
    ''' </summary>
    Public Shared Function GetControlByName(ByRef ctl As Control, ByVal strName As String) As Control
        Dim ctlReturn As Control
        For Each child As Control In ctl.Controls
            If child.Name.ToUpper = strName.ToUpper Then
                Return child
            End If
            If Not child.Controls Is Nothing AndAlso _
             child.Controls.Count > 0 Then
                ctlReturn = GetControlByName(child, strName)
                If Not ctlReturn Is Nothing Then
                    Return ctlReturn
                End If
            End If
        Next
        Return Nothing
    End Function
#End Region
#Region "截屏"
    ''' <summary>
    ''' Copies an iWidth by iHeight area of the screen, starting at pointStart in screen
    ''' coordinates, into a new Bitmap; nothing is shown on screen.
    ''' </summary>
    Public Shared Function PrintScreen(ByVal pointStart As Point, _
     ByVal iWidth As Integer, ByVal iHeight As Integer) As Drawing.Bitmap
        Dim hScreenDC As Integer
        Dim hMemDC As Integer
        Dim hBitmap As Integer
        Dim hOldBitmap As Integer
        'get the entire screen's dc
        hScreenDC = GetDC(0)
        'create a memory dc
        hMemDC = CreateCompatibleDC(hScreenDC)
        'create the bitmap for the picture.hdc
        hBitmap = CreateCompatibleBitmap(hScreenDC, iWidth, iHeight)
        'pick the picture's bitmap into the memorydc
        'store the pervious bitmap
        hOldBitmap = SelectObject(hMemDC, hBitmap)
        'capture the screen and point to the desktop's dc
        BitBlt(hMemDC, 0, 0, iWidth, iHeight, hScreenDC, _
         pointStart.X, pointStart.Y, SRCCOPY)
        'renew the bitmap
        hBitmap = SelectObject(hMemDC, hOldBitmap)
        ' Image.FromHbitmap copies the pixels into a GDI+ bitmap, which is why the GDI bitmap can
        ' be deleted straight after.
        Dim bmpResult As Drawing.Bitmap = System.Drawing.Image.FromHbitmap(New IntPtr(hBitmap))
        ' The bitmap was deselected from the memory DC above, which must happen before it can be
        ' deleted; the memory DC is deleted and the screen DC released, in that order.
        DeleteObject(hBitmap)
        DeleteDC(hMemDC)
        ReleaseDC(0, hScreenDC)
        Return bmpResult
    End Function
    ''' <summary>
    ''' 对当前窗体截屏
    ''' 第一个参数：
    '''     pointStart坐标, 其位置应该从Me.PointToScreen()中获取
    '''         获取窗体相对屏幕的原点坐标
    '''     比对(0,0)坐标, 其窗体在屏幕的左上角
    ''' 第二个参数 参数
    ''' 第三个参数 参数
    ''' </summary>
    ''' <param name="hwd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PrintScreen(ByVal hwd As Integer) As Drawing.Bitmap
        ' The window is activated first, then its rectangle from GetWindowRect supplies the
        ' capture origin and size for the area overload.
        SetActiveWindow(hwd)
        Dim rect As New Rectangle
        GetWindowRect(hwd, rect)
        Dim ptStart As New Point(rect.X, rect.Y)
        Return PrintScreen(ptStart, rect.Width, rect.Height)
    End Function
#End Region
#Region "将窗体加入到TabPage中"
    ''' <summary>
    ''' 将窗体加入到主面板(一般加入到TabPage中)
    ''' </summary>
    ''' <param name="pnlMain"></param>
    ''' <param name="frm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddFormToPanel(ByRef frm As Form, ByRef pnlMain As Control) As Boolean
        ' Clears the container's existing controls before adding the form.
        Return AddFormToPanel(frm, pnlMain, True)
    End Function
    ''' <summary>
    ''' 将窗体加入到主面板(一般加入到TabPage中)
    ''' </summary>
    ''' <param name="pnlMain"></param>
    ''' <param name="frm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddFormToPanel(ByRef frm As Form, ByRef pnlMain As Control, ByVal bClear As Boolean) As Boolean
        ' Turns the form into a borderless child that fills the container; TopLevel must be False
        ' because WinForms will not add a top-level form to another control's Controls collection.
        With frm
            .FormBorderStyle = FormBorderStyle.None
            .WindowState = FormWindowState.Normal
            .KeyPreview = True
            .MaximizeBox = False
            .MinimizeBox = False
            .HelpButton = True
            .TopLevel = False
            .Dock = DockStyle.Fill
            .AutoScroll = True
        End With
        With pnlMain
            .SuspendLayout()
            If bClear Then
                ' Controls.Clear removes the previous content without disposing it, so forms shown
                ' earlier stay alive until their owner disposes them.
                .Controls.Clear()
            End If
            frm.SuspendLayout()
            .Controls.Add(frm)
        End With

        ' The form is shown and its layout resumed before the container's, so the container lays
        ' out a form that is already visible and docked.
        frm.Visible = True
        frm.ResumeLayout()
        pnlMain.ResumeLayout() '显示界面
        Return True
    End Function
#End Region
#Region "控件的文本显示宽度和高度"
    Private Shared Function GetTextSizeF(ByVal strText As String, ByVal ctl As Control) As SizeF
        ' Line breaks are removed first, so multi-line text is measured as a single line.
        Dim strTemp As String = clsString.Replace(strText, Chr(13) & Chr(10), String.Empty)
        Dim g As Graphics = ctl.CreateGraphics
        ' Two spaces are padded on each side, so the result includes a margin; measuring uses the
        ' control's own font and a graphics object disposed right after.
        Dim sizeF As SizeF = g.MeasureString(String.Format("  {0}  ", strTemp), ctl.Font)
        g.Dispose()
        Return sizeF
    End Function
    ''' <summary>
    ''' 根据指定的字体 得到字符串显示的宽
    ''' </summary>
    ''' <param name="strText"></param>
    ''' <param name="ctl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextWidth(ByVal strText As String, ByVal ctl As Control) As Integer
        ' CInt rounds to the nearest whole number, with halves going to the even one: a width of
        ' 44.5 gives 44 and 45.5 gives 46.
        Return CInt(GetTextSizeF(strText, ctl).Width)
    End Function
    ''' <summary>
    ''' 根据指定的字体 得到字符串显示的高
    ''' </summary>
    ''' <param name="strText"></param>
    ''' <param name="ctl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTextHeight(ByVal strText As String, ByVal ctl As Control) As Integer
        Return CInt(GetTextSizeF(strText, ctl).Height)
    End Function
#End Region
#Region "点是否包含在控件内"
    ''' <summary>
    ''' 判断控件是否包含所写的点
    ''' </summary>
    ''' <param name="ctl"></param>
    ''' <param name="p"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsCtrlContainPoint(ByVal ctl As Control, ByVal p As Point) As Boolean
        ' Location is relative to the control's parent, so p must be in the parent's client
        ' coordinates. Rectangle.Contains excludes the right and bottom edges: a control at
        ' (10,10) sized 100x20 contains (109,29) but not (110,10).
        Dim rectCalc As New Rectangle(New Point(ctl.Location.X, ctl.Location.Y), ctl.Size)
        Return rectCalc.Contains(p)
    End Function
#End Region
#Region "将窗体居中"
    ''' <summary>
    ''' 将窗体Form居中
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <remarks></remarks>
    Public Shared Sub CenterActiveForm(ByRef frm As Form)
        ' A minimized form is restored first, maximized if it has a maximize box and normal
        ' otherwise, so the size used below is its real size.
        If frm.WindowState = FormWindowState.Minimized Then
            If frm.MaximizeBox Then
                frm.WindowState = FormWindowState.Maximized
            Else
                frm.WindowState = FormWindowState.Normal
            End If
        End If
        Dim screenCenter As Point
        '得到工作区的矩形
        With My.Computer.Screen.WorkingArea
            ' Example: a working area from (0,0) to (1920,1040) gives a center of (960,520); an
            ' 800x600 form is moved by (-400,-300) to (560,220).
            screenCenter = New Point(CInt((.Left + .Right) / 2), CInt((.Top + .Bottom) / 2))
        End With

        '得到有窗体的中心点
        Dim formCenter As Point = frm.PointToClient(screenCenter)

        '取偏移量
        Dim formLocation As Point = screenCenter
        formLocation.Offset(CInt(-frm.Width / 2), CInt(-frm.Height / 2))
        frm.Location = formLocation
        ' Brings the centered form to the front.
        frm.Activate() '前置
    End Sub
#End Region
#Region "用于更新DataBinging结束上一次"
    ''' <summary>
    ''' 通过输入域的数据绑定取消编辑，解决输入域当前单元未完成编辑时。
    ''' 显示的内容与数据源内容不一致的问题
    ''' </summary>
    ''' <param name="ctl"></param>
    ''' <remarks></remarks>
    Public Shared Sub EndCurrentEdit(ByRef ctl As Control)
        ' Only the first binding is written back: its current control value is pushed to the data
        ' source. Controls without bindings are left unchanged.
        If ctl.DataBindings.Count > 0 Then
            ctl.DataBindings(0).WriteValue()
            Return
        End If
    End Sub
#End Region
#Region "获取控件所属的Parent"
    ''' <summary>
    ''' 获取控件所属的Form
    ''' </summary>
    ''' <param name="ctl">当前控件对象</param>
    ''' <returns>所属Form, 通过Parent往上递归查找</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFormByCtrl(ByRef ctl As Control) As Form
        Dim ctlForm As Control = Nothing
        ' The search starts at the parent, so passing a Form itself returns its containing form,
        ' not itself.
        ctlForm = ctl.Parent
        If TypeOf (ctlForm) Is Form Then
            Return CType(ctlForm, Form)
        End If
        Return GetFormByCtrl(ctlForm)
    End Function
#End Region
#Region "引用定义从未使用过的泛型时，原factory模式方法实现"
    Public Shared Function CreateInstance(ByVal pType As Type) As Object
        Dim t As Type = pType
        ' InvokeMember with CreateInstance and no arguments calls the type's parameterless
        ' constructor.
        Dim ctrlNew As Object = t.InvokeMember(Nothing, Reflection.BindingFlags.CreateInstance, _
            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Return ctrlNew
    End Function
#End Region
#Region "添加Form到Form上"
    ''' <summary>
    ''' Unlike AddFormToPanel this changes no form properties; frmChild must already be
    ''' non-top-level for Controls.Add to accept it.
    ''' </summary>
    Public Shared Sub AddFormToForm(ByRef frmParen As Form, ByRef frmChild As Form)
        frmParen.SuspendLayout()
        frmChild.SuspendLayout()
        frmParen.Controls.Add(frmChild)
        frmChild.Visible = True
        frmChild.ResumeLayout()
        frmParen.ResumeLayout() '显示界面
    End Sub
#End Region
#Region "添加和清空控件"
    Public Shared Sub AddControls(ByRef ctlDes As Control, ByRef ctlSrcs As Control())
        With ctlDes
            .SuspendLayout()
            .Controls.AddRange(ctlSrcs)
            ' ResumeLayout(False) followed by PerformLayout gives one layout pass after all
            ' controls are added.
            .ResumeLayout(False)
            .PerformLayout()
        End With
    End Sub
    Public Shared Sub ClearControls(ByRef ctl As Control)
        ' Runs backwards because disposing a child removes it from ctl.Controls, which would shift
        ' later indexes in a forward loop.
        For i As Integer = ctl.Controls.Count - 1 To 0 Step -1
            Dim child As Control = ctl.Controls(i)
            ' A child with more than one child of its own is recursed into and kept, while any
            ' other child is disposed with its contents. Example: a panel holding two buttons
            ' loses the buttons but stays; a panel holding one button is disposed.
            If child.Controls.Count > 1 Then
                ClearControls(child)
            Else
                child.Dispose()
            End If
        Next
    End Sub
#End Region
#Region "获取控件在容器中的位置 X,Y坐标"
    ''' <summary>
    ''' Adds the Location of each ancestor below ctlTop to pPoint, which is passed by reference;
    ''' ctl's own Location is not added. Example: ctl in a Panel at (20,30) inside a GroupBox at
    ''' (5,5) inside ctlTop raises pPoint by (25,35). If ctlTop is not an ancestor, offsets are
    ''' summed up to the root.
    ''' </summary>
    Public Shared Sub GetCtrlLocation(ByRef ctl As Control, ByRef ctlTop As Control, ByRef pPoint As Point)
        Dim ctlParent As Control = ctl.Parent
        If Not ctlParent Is Nothing Then
            If Not ctlParent Is ctlTop Then
                pPoint.Offset(ctlParent.Location.X, ctlParent.Location.Y) '增加偏移量
                GetCtrlLocation(ctlParent, ctlTop, pPoint)
            End If
        End If
    End Sub
#End Region
#Region "设定提示"
    ''' <summary>
    ''' 获取障碍提示的帮助信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCtrlToolTip() As ToolTip
        ' A new ToolTip is created on every call, so callers own it and share nothing between
        ' them.
        Dim ct As New ToolTip
        '其鼠标悬停的时间(显示toolTip提示的时间）
        With ct
            ' Setting AutomaticDelay also resets the other delays from it, so InitialDelay and
            ' ReshowDelay must be set after it, while AutoPopDelay keeps the value derived from
            ' it.
            .AutomaticDelay = 25000
            .InitialDelay = 100
            .ReshowDelay = 0
            ' 如果当前窗体处于非激活时是否显示
            .ShowAlways = True
        End With
        Return ct
    End Function
#End Region
#Region "窗体震动"
    Public Shared Sub ShakeForm(ByRef frm As Form)
        Dim x = frm.Left
        Dim y = frm.Top
        ' Ten steps alternating between +10 and -10 on both axes give five diagonal jolts and
        ' back.
        For iCounter As Integer = 0 To 9
            If iCounter Mod 2 = 0 Then
                frm.Left += 10
                frm.Top += 10
            Else
                frm.Left -= 10
                frm.Top -= 10
            End If
            ' Sleeps on the calling thread, so the caller is blocked for about 300 ms (10 × 30
            ' ms).
            Threading.Thread.Sleep(30)
        Next
        ' The saved position is restored explicitly, so the form ends exactly where it started.
        frm.Left = x
        frm.Top = y
    End Sub
#End Region

End Class
