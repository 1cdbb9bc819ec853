' Loads and saves four scan settings for one scanner in an INI file under the application's AppSet
' folder, using the scanner name as the INI section. ScannerName must be assigned before the form
' loads. Load then fills the controls from that section, and OK writes them back before closing.
Imports DalteTia.MessageShow
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports DalteTia.CommonFun
Imports DalteTia.FileLib


Partial Public Class frm扫描参数
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#End Region

    Private m_strScannerName As String
    ''' <summary>
    ''' The path is fixed beside the executable, and each scanner gets its own section in this file.
    ''' </summary>
    Private m_strScanSetFile As String = Application.StartupPath & "\AppSet\Scan.ini"
    Private m_strScanSection As String

    Public WriteOnly Property ScannerName() As String
        Set(ByVal Value As String)
            m_strScannerName = Value
        End Set
    End Property

    Private Sub Beloaded()
        Try
            m_strScanSection = m_strScannerName

            ' If the file is missing, the controls keep their designer defaults.
            If IsFileExists(m_strScanSetFile) Then
                ' The combo settings are stored as list indexes, not item text, so reordering the
                ' combo items changes what saved files mean.
                comboTXYS.SelectedIndex = Obj2Number(GetIniKey(m_strScanSetFile, m_strScanSection, "TXYS"))
                numLD.Value = Obj2Number(GetIniKey(m_strScanSetFile, m_strScanSection, "LD"))
                munDBD.Value = Obj2Number(GetIniKey(m_strScanSetFile, m_strScanSection, "DBD"))
                comboYMDX.SelectedIndex = Obj2Number(GetIniKey(m_strScanSetFile, m_strScanSection, "YMDX"))
            End If

        Catch ex As Exception
            ShowExceptionMsg(ex)
        End Try
    End Sub

    Private Function SetScanPro() As Boolean
        Try
            ' These keys must match those read in Beloaded; a new setting needs both sides.
            WriteIniKey(m_strScanSetFile, m_strScanSection, "TXYS", comboTXYS.SelectedIndex)
            WriteIniKey(m_strScanSetFile, m_strScanSection, "LD", numLD.Value)
            WriteIniKey(m_strScanSetFile, m_strScanSection, "DBD", munDBD.Value)
            WriteIniKey(m_strScanSetFile, m_strScanSection, "YMDX", comboYMDX.SelectedIndex)

            Return True
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
            Return False
        End Try
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' On failure the error has already been shown, and the form stays open for a retry or
        ' Cancel.
        If SetScanPro() Then
            Me.Close()
        Else

        End If
    End Sub

    Private Sub frm扫描参数_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs at Load rather than in New, so a ScannerName set after construction is used.
        Beloaded()
    End Sub

    Private Sub frm扫描参数_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub
End Class
