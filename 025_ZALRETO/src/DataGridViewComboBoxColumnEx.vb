' Combo box grid column with a DropDownStyle property, backed by a field that starts as
' DropDownList (enum value 2).
Imports System.ComponentModel

Public Class DataGridViewComboBoxColumnEx : Inherits DataGridViewComboBoxColumn
    Private m_dropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDownList

    <DefaultValue(2), Description("控制组合框的外观和功能")> _
    Public Property DropDownStyle() As ComboBoxStyle
        Get
            Return m_dropDownStyle
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBoxStyle)
            m_dropDownStyle = value
        End Set
    End Property

End Class
