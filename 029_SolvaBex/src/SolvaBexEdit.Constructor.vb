Imports AxCELL50Lib
Imports ZALRETO.comboEX

Partial Public Class SolvaBexEdit
    Inherits System.Windows.Forms.Form


#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        ' Created first: designer-set values raise handlers that use it.
        m_clsCell = New CellOperation
        InitializeComponent()
    End Sub

'----- Windows 窗体设计器生成的代码 ----
#End Region
End Class
