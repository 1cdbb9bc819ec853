Option Strict Off
Option Explicit On
Imports symbol.GlobalVars
Imports ZALRETO.comboEX
Imports System.Data.SqlClient
Partial Public Class SolvaBexI
    Inherits System.Windows.Forms.Form
#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        ' Created first: designer-set values raise handlers that use it.
        m_clsCell = New CellOperation
        InitializeComponent()
    End Sub

#End Region

End Class
