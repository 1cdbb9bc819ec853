Partial Class FCDataGridView

    ''' <summary>
    ''' 釋放控制原始碼
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_bStlyeSaveFile AndAlso Not m_strDGStyleFile = String.Empty Then
            SaveDGStyle(m_strDGStyleFile, m_strDGID)
            If AllowDGSorting Then
                If SaveSort Then SaveDataGridViewSort()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下过程是组件设计器所必需的
    '可以使用组件设计器修改它。
    '不要使用代码编辑器修改它。
    Private Sub InitializeComponent()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FCDataGridView
        '
        Me.RowTemplate.Height = 23
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
