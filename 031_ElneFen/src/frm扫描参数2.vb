' Dialog that asks the current TWAIN data source which settings it supports and fills controls for
' pixel type, horizontal and vertical resolution, page size, brightness and contrast. It then
' writes the chosen values back through ScanProParam. The caller must assign picScanner before the
' form loads, because the Load handler at once uses it in Beloaded. Beloaded opens a session, sets
' each capability, reads CapSupported and CapType, and hands off to SetCombo or SetNumericUpDown.
' OK runs SetScanPro and closes only when saving succeeds. m_strScanSection, taken from the data
' source name, links the values read and the values written.
Imports DalteTia
Imports DalteTia.CommonFun
Imports DalteTia.MessageShow
Public Class frm扫描参数2

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private m_picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro
    ''' <summary>
    ''' Used here only to check that the file exists before the saved brightness and contrast are
    ''' applied.
    ''' </summary>
    Private m_strScanSetFile As String = Application.StartupPath + "\AppSet\Scan.ini"
    ''' <summary>
    ''' Set in Beloaded and used as the section key for every read and write, so saving depends on
    ''' the form having loaded first.
    ''' </summary>
    Private m_strScanSection As String '//扫描仪类型名称

    Public WriteOnly Property picScanner() As PegasusImaging.WinForms.TwainPro4.PICTwainPro
        Set(ByVal Value As PegasusImaging.WinForms.TwainPro4.PICTwainPro)
            m_picScanner = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Capability picks which capability the later CapSupported, CapType and CapValue reads
    ''' describe, so each block must set it before reading. A control whose capability the device
    ''' lacks stays disabled, and SetScanPro then skips it.
    ''' </summary>
    Private Sub Beloaded()
        Try
            m_picScanner.OpenDSM()
            m_picScanner.OpenSession()
            Dim iDeviceIndex As Int32 = m_picScanner.CurrentDataSource
            ' The name of the active data source becomes the settings section, so each scanner
            ' keeps its own saved values.
            m_strScanSection = m_picScanner.DataSourceList_Get(iDeviceIndex)

            With m_picScanner
                .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_PIXELTYPE
                comboTXYS.Enabled = .CapSupported
                If .CapSupported Then
                    SetCombo(m_picScanner, comboTXYS, ScanProParam.GetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.图像颜色))
                End If

                .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_XRESOLUTION
                comboSPFBL.Enabled = .CapSupported
                If .CapSupported Then
                    SetCombo(m_picScanner, comboSPFBL, ScanProParam.GetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.水平分辨率))
                End If

                .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_YRESOLUTION
                comboCZFBL.Enabled = .CapSupported
                If .CapSupported Then
                    SetCombo(m_picScanner, comboCZFBL, ScanProParam.GetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.垂直分辨率))
                End If

                .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_SUPPORTEDSIZES
                comboYMDX.Enabled = .CapSupported
                If .CapSupported Then
                    SetCombo(m_picScanner, comboYMDX, ScanProParam.GetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.页面大小))
                End If

                .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_BRIGHTNESS
                numLD.Enabled = .CapSupported
                If .CapSupported Then
                    SetNumericUpDown(m_picScanner, numLD)
                End If

                .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_CONTRAST
                numDBD.Enabled = .CapSupported
                If .CapSupported Then
                    SetNumericUpDown(m_picScanner, numDBD)
                End If

                ' This runs after the ranges above are set, so a saved value outside the scanner's
                ' limits is taken as the nearer limit. Without the ini file, the values above stay.
                If FileLib.IsFileExists(m_strScanSetFile) Then
                    ' Worked example: with a range of 0 to 255 and a saved value of 300, Math.Max
                    ' gives 300, then Math.Min gives 255.
                    numLD.Value = Math.Min(numLD.Maximum, Math.Max(numLD.Minimum, Convert.ToDecimal(Obj2Number(ScanProParam.GetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.亮度)))))
                    numDBD.Value = Math.Min(numDBD.Maximum, Math.Max(numDBD.Minimum, Convert.ToDecimal(Obj2Number(ScanProParam.GetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.对比度)))))
                End If

            End With
            m_picScanner.CloseSession()
        Catch ex As Exception
            ShowExceptionMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the combo from the current capability's values and selects strVal, or no item if
    ''' strVal is not found.
    ''' </summary>
    Private Sub SetCombo(ByVal picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro, ByRef combo As ComboBox, ByVal strVal As String)
        With combo
            .BeginUpdate()
            .Items.Clear()
            Select Case picScanner.CapType
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_ONEVALUE
                    ' A single-value capability leaves one fixed choice.
                    .Items.Add(picScanner.CapValue)
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_ENUMERATION
                    ' Enumerations bind to a table so the list shows descriptions while
                    ' SelectedValue gives the numeric code.
                    .DataSource = GetEnumDS(picScanner).Tables(0).Copy
                    .DisplayMember = "MC"
                    .ValueMember = "DM"
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_ARRAY
                    For i As Int32 = 0 To m_picScanner.CapNumItems - 1
                        .Items.Add(picScanner.CapItem_Get(i))
                    Next
                ' Range capabilities add nothing, so the item count stays 0 and the combo is
                ' disabled below.
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_RANGE

            End Select
            .EndUpdate()
            '//设置列表属性:数值只读
            .DropDownStyle = ComboBoxStyle.DropDownList

            ' With a DataSource set, Items.Count counts the bound rows.
            If combo.Items.Count = 0 Then
                combo.Enabled = False
            Else
                ' Non-numeric or empty saved values leave no selection, and SetScanPara then skips
                ' writing that setting.
                If IsNumeric(strVal) Then
                    If .DataSource Is Nothing Then
                        ' FindStringExact returns -1 when no item text matches, which also clears
                        ' the selection.
                        .SelectedIndex = .FindStringExact(strVal)
                    Else
                        .SelectedValue = strVal
                    End If
                Else
                    .SelectedIndex = -1
                End If
            End If

        End With
    End Sub


    ''' <summary>
    ''' One-value capabilities pin the range to that single value. Enumeration and array
    ''' capabilities leave the control's existing range as it is.
    ''' </summary>
    Private Sub SetNumericUpDown(ByVal picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro, ByVal num1 As NumericUpDown)
        With num1
            Select Case picScanner.CapType
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_ONEVALUE
                    Dim iValue As Int32 = picScanner.CapValue
                    .Maximum = iValue
                    .Minimum = iValue
                    .Text = iValue
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_ENUMERATION
                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_RANGE
                    .Maximum = picScanner.CapMax
                    .Minimum = picScanner.CapMin
                    ' Zero is a starting value; Beloaded then overwrites it when the settings file
                    ' exists.
                    .Value = 0

                Case PegasusImaging.WinForms.TwainPro4.tagenumCapType.CAP_TYPE_ARRAY
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Builds one table of code (DM) and display text (MC) pairs from the current enumeration
    ''' capability's items.
    ''' </summary>
    Private Function GetEnumDS(ByVal picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro) As DataSet
        Dim data As New DataSet
        data.Tables.Add(New DataTable)

        With data.Tables(0)
            '//添加列
            .Columns.Add(New DataColumn("DM", GetType(Integer)))
            .Columns.Add(New DataColumn("MC", GetType(String)))

            Dim row As DataRow
            Dim DM As Integer
            Dim MC As String

            For i As Integer = 0 To picScanner.CapNumItems - 1
                '//添加行
                row = .NewRow
                DM = picScanner.CapItem_Get(i)
                MC = picScanner.CapDesc_Get(i)

                ' Items without a description show their code, so a value of 300 with an empty
                ' description is shown as "300".
                If MC = String.Empty Then MC = DM.ToString

                With row
                    .Item("DM") = DM
                    .Item("MC") = MC
                End With
                .Rows.Add(row)
            Next
        End With
        ' Marks the new rows as unchanged so the table holds only the values as loaded.
        data.AcceptChanges()
        Return data
    End Function


    ''' <summary>
    ''' Returns False and saves nothing if either number box fails validation. Otherwise each
    ''' enabled control writes its value under m_strScanSection. Disabled controls leave their
    ''' stored settings unchanged.
    ''' </summary>
    Private Function SetScanPro() As Boolean
        Try
            If numLD.Validate() = False Then
                ShowMsg(String.Format("亮度不在指定范围[{0} - {1}]内!", numLD.Minimum, numLD.Maximum), MsgStyle.Warning)
                Return False
            End If

            If numDBD.Validate() = False Then
                ShowMsg(String.Format("对比度不在指定范围[{0} - {1}]内!", numDBD.Minimum, numDBD.Maximum), MsgStyle.Warning)
                Return False
            End If
            If comboTXYS.Enabled Then SetScanPara(ScanProParam.扫描参数.图像颜色, comboTXYS)
            If comboSPFBL.Enabled Then SetScanPara(ScanProParam.扫描参数.水平分辨率, comboSPFBL)
            If comboCZFBL.Enabled Then SetScanPara(ScanProParam.扫描参数.垂直分辨率, comboCZFBL)
            If comboYMDX.Enabled Then SetScanPara(ScanProParam.扫描参数.页面大小, comboYMDX)
            If numLD.Enabled Then ScanProParam.SetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.亮度, numLD.Value)
            If numDBD.Enabled Then ScanProParam.SetParamValue(Me.m_strScanSection, ScanProParam.扫描参数.对比度, numDBD.Value)
            Return True
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when nothing is selected. Plain lists return the shown text. Bound lists
    ''' return the DM code, the same form that SetCombo matches through SelectedValue on the next
    ''' load.
    ''' </summary>
    Private Function GetComboBoxSelectValue(ByVal cbx As ComboBox) As String
        If cbx.SelectedIndex = -1 Then
            Return Nothing
        Else
            If cbx.DataSource Is Nothing Then
                Return cbx.Text
            Else
                Return cbx.SelectedValue.ToString
            End If
        End If
    End Function

    ''' <summary>
    ''' A combo with no selection is skipped, so an earlier saved value stays in place instead of
    ''' being cleared.
    ''' </summary>
    Private Sub SetScanPara(ByVal scanPara As ScanProParam.扫描参数, ByVal cbx As ComboBox)
        Dim strVal As String = GetComboBoxSelectValue(cbx)
        If Not strVal Is Nothing Then ScanProParam.SetParamValue(Me.m_strScanSection, scanPara, strVal)
    End Sub




    ''' <summary>
    ''' Closes without saving anything.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The form stays open after a failed save so the user can correct the values.
        If SetScanPro() Then
            Close()
        End If
    End Sub

    Private Sub frm扫描参数2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Beloaded()
    End Sub

    Private Sub frm扫描参数2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub



End Class
