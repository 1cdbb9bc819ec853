' Lists the TWAIN data sources known to a scanner control that the caller supplies, and saves the
' user's choice. Loading the form opens the source manager, fills the list and preselects the
' control's current source. Confirming makes the chosen source current and writes its index and
' name to the "默认扫描仪" section.
Imports System
Imports System.Windows.Forms
Imports PegasusImaging.WinForms.TwainPro4

Public Class frm选择扫描仪

    ''Pegasus Scan control isntance
    Private m_picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro

    ''' <summary>
    ''' This must be set before the form loads, because the Load handler uses the control straight
    ''' away.
    ''' </summary>
    Public WriteOnly Property picScanner() As PegasusImaging.WinForms.TwainPro4.PICTwainPro
        Set(ByVal Value As PegasusImaging.WinForms.TwainPro4.PICTwainPro)
            m_picScanner = Value
        End Set
    End Property

    ''初始化扫描仪列表控件
    Private Sub AddScanner()
        m_picScanner.OpenDSM()
        Dim nCount As Integer = m_picScanner.DataSourceCount
        Dim i As Integer
        Dim nCur As Integer
        If nCount > 0 Then
            lstScanner.BeginUpdate()
            For i = 0 To nCount - 1
                lstScanner.Items.Add(m_picScanner.DataSourceList_Get(i))
            Next i
            lstScanner.EndUpdate()
            nCur = m_picScanner.CurrentDataSource
            ' The list order matches the source indices, so the current source's index selects its
            ' own entry.
            lstScanner.SelectedIndex = nCur
        End If
    End Sub

    ''选择扫描仪
    Private Sub SelScanner()
        Dim nSel As Integer
        nSel = lstScanner.SelectedIndex
        If nSel >= 0 Then
            m_picScanner.SetDataSource(nSel)
        End If
        ' The index is saved even when nothing is selected, in which case -1 is written.
        ScanProParam.SetParamValue(ScanProParam.DEFSACNNER, ScanProParam.扫描参数.扫描仪, nSel)
        ' The name is written only when an entry is selected.
        If lstScanner.SelectedItem IsNot Nothing Then
            ScanProParam.SetParamValue(ScanProParam.DEFSACNNER, ScanProParam.扫描参数.扫描仪名, lstScanner.SelectedItem.ToString)
        End If
    End Sub
    Private Sub btn取消_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn取消.Click
        Me.Close()
    End Sub

    Private Sub btn选定_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn选定.Click
        SelScanner()
        Me.Close()
    End Sub

    Private Sub frm选择扫描仪_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        AddScanner()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Class
