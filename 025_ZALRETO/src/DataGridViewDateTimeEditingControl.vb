' Provides a DataGridView cell editor built on SimpleDateTextBox. The grid hosts it through
' IDataGridViewEditingControl and supplies its grid and row index. Its formatted value is simply
' its Text in both directions, so any conversion to a stored date happens outside this control.
' Each text change sets the changed flag and tells the grid the current cell is dirty. The grid
' can then commit the edit. The grid must assign EditingControlDataGridView before text changes
' occur.
Imports System.Windows.Forms
Imports UICommon

''' <summary>
''' 日期时间文本框
''' </summary>
''' <remarks></remarks>
Public Class DataGridViewDateTimeEditingControl
    Inherits SimpleDateTextBox
    Implements IDataGridViewEditingControl

    ' hold a reference to the grid in case we need to access member properties/methods
    Private _dataGridViewControl As DataGridView
    ''' <summary>
    ''' Set by OnTextChanged. The grid reads and resets this through EditingControlValueChanged.
    ''' </summary>
    Private _valueIsChanged As Boolean = False
    Private _rowIndexNum As Integer

    ''' <summary>
    ''' Applies the cell's font and colors to this editing control
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        With Me
            .Font = dataGridViewCellStyle.Font
            .ForeColor = dataGridViewCellStyle.ForeColor
            .BackColor = dataGridViewCellStyle.BackColor
        End With
    End Sub

    ''' <summary>
    ''' Gets or sets the datagridview that contains this editing control
    ''' </summary>
    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return _dataGridViewControl
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            _dataGridViewControl = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the value of the date column this control is editing.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            ' Whatever value the grid formats for the cell is shown as text, with no date parsing
            ' here.
            Me.Text = CStr(value)
        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _rowIndexNum
        End Get
        Set(ByVal value As Integer)
            _rowIndexNum = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            _valueIsChanged = value
        End Set
    End Property

    ''' <summary>
    ''' Returning True for every key means the text box keeps arrows, Home, End and similar keys.
    ''' The grid does not use them for cell navigation while editing.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        Return True
    End Function

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            ' Uses the control's own cursor, so the editing panel matches the text box.
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' The error context is ignored. This returns the same text as EditingControlFormattedValue.
    ''' </summary>
    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    ''' <summary>
    ''' Nothing is selected or reset when editing starts, whatever selectAll says.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The grid does not move the editor when the value changes.
            Return False
        End Get
    End Property

    Public Sub New()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        _valueIsChanged = True
        ' Marking the cell dirty lets the grid raise CurrentCellDirtyStateChanged and treat the
        ' cell as edited before focus leaves it.
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnTextChanged(e)
    End Sub

End Class
