''' <summary>
''' Shows one of two public sizes in TxtHeight, picked by the ComDW unit selection; callers must set
''' both fields beforehand.
''' </summary>
Public Class frm行列大小
    Public m_sizemm As Integer
    Public m_sizepx As Integer

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComDW.SelectedIndexChanged
        ' Index 1 shows m_sizepx; any other index, including -1, shows m_sizemm.
        If Me.ComDW.SelectedIndex = 1 Then
            Me.TxtHeight.Text = m_sizepx
        Else
            Me.TxtHeight.Text = m_sizemm
        End If
    End Sub
End Class
