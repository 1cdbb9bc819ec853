''' <summary>
''' Column of DataGridViewComboBoxExCell: text cells edited through a drop-down list bound to DataSource,
''' in which the user may also type a value that is not in the list.
''' </summary>
Public Class DataGridViewComboBoxExColumn
    Inherits DataGridViewColumn

    Public Sub New()
        ' The cell given here becomes the CellTemplate, and the grid clones it for new rows, so
        ' every cell of this column is a DataGridViewComboBoxExCell.
        MyBase.New(New DataGridViewComboBoxExCell)
    End Sub

    ''' <summary>
    ''' Held by reference: Clone hands the same object to the copy, so both columns share one list.
    ''' </summary>
    Public Property DataSource As Object
    Public Property DisplayMember As String = ""
    Public Property ValueMember As String = ""

    ''' <summary>
    ''' MyBase.Clone copies only DataGridViewColumn state, so each property this class adds must be
    ''' copied here or a cloned column loses it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim col As DataGridViewComboBoxExColumn = DirectCast(MyBase.Clone(), DataGridViewComboBoxExColumn)
        col.DataSource = DataSource
        col.DisplayMember = DisplayMember
        col.ValueMember = ValueMember
        Return col
    End Function
End Class

''' <summary>
''' Editing control of DataGridViewComboBoxExCell: an editable ComboBox whose text is the cell value.
''' </summary>
Public Class DataGridViewComboBoxExEditingControl
    Inherits ComboBox
    Implements IDataGridViewEditingControl

    Private m_dgv As DataGridView
    Private m_bValueChanged As Boolean
    Private m_iRowIndex As Integer

    Public Sub New()
        ' DropDown, not DropDownList, lets the user type text that is missing from the items.
        Me.DropDownStyle = ComboBoxStyle.DropDown
    End Sub

    ''' <summary>
    ''' The value is the plain Text, so typed text not in the list reaches the cell unchanged, and
    ''' Nothing sets an empty Text.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            Me.Text = Convert.ToString(value)
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
        Me.ForeColor = dataGridViewCellStyle.ForeColor
        Me.BackColor = dataGridViewCellStyle.BackColor
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return m_iRowIndex
        End Get
        Set(ByVal value As Integer)
            m_iRowIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Masking with KeyCode drops Shift, Ctrl and Alt, so Shift+Left also stays in the box to move
    ''' the caret or selection instead of leaving the cell.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Select Case key And Keys.KeyCode
            Case Keys.Up, Keys.Down, Keys.Home, Keys.End, Keys.Left, Keys.Right
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    ''' <summary>
    ''' With selectAll the whole text is selected, so the first key typed replaces it.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll Then Me.SelectAll()
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return m_dgv
        End Get
        Set(ByVal value As DataGridView)
            m_dgv = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return m_bValueChanged
        End Get
        Set(ByVal value As Boolean)
            m_bValueChanged = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' Any text change, typed or picked from the list, sets the changed flag and marks the grid
    ''' cell dirty so the grid commits the text; before the grid assigns EditingControlDataGridView,
    ''' only the flag is set.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        m_bValueChanged = True
        If m_dgv IsNot Nothing Then m_dgv.NotifyCurrentCellDirty(True)
    End Sub
End Class
