Imports AxCELL50Lib
Imports ZALRETO.comboEX

Partial Public Class SolvaBexEdit
    Inherits System.Windows.Forms.Form


#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        InitializeComponent()
        m_clsCell = New CellOperation
    End Sub

'----- Windows 窗体设计器生成的代码 ----
#End Region
End Class
