''' <summary>
''' Extends the standard combo box with a grey placeholder and a per-control input history stored in
''' a file. The placeholder is written into Text when the box is empty and removed on focus or
''' drop-down. History is read through CboInputManage when the control is created or UserDataDir
''' changes, and Enter (or a call to SaveInputValue) writes the current text and reloads the list.
''' The file name uses the top-level form's Name, so loading waits until the box sits on a form.
''' </summary>
Public Class FCSearchComboBox
    Inherits System.Windows.Forms.ComboBox

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows.Forms 类撰写设计器支持所必需的
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'Windows.Forms 类撰写设计器支持所必需的
        '
        InitializeComponent()
    End Sub

    'UserControl 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows.Forms 类撰写设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows.Forms 类撰写设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Private m_strTipText As String
    Public Property TipText() As String
        Get
            Return m_strTipText
        End Get
        Set(ByVal Value As String)
            m_strTipText = Value
            ' The tip appears at once only if the box is empty; otherwise it shows at the next
            ' loss of focus with empty text.
            SetTipText()
        End Set
    End Property
    Private m_strUserDataDir As String
    Public Property UserDataDir() As String
        Get
            Return m_strUserDataDir
        End Get
        Set(ByVal Value As String)
            m_strUserDataDir = Value
            ' History loads as soon as a directory is set with AutoComplete on, or when the control
            ' is created if the box is not yet on a form. Turning AutoComplete back on later does
            ' not reload it.
            If IsAutoComplete() AndAlso Me.TopLevelControl IsNot Nothing Then SetAutoComplete()
        End Set
    End Property
    Private m_bAutoComplete As Boolean = True
    Public Property AutoComplete() As Boolean
        Get
            Return m_bAutoComplete
        End Get
        Set(ByVal Value As Boolean)
            m_bAutoComplete = Value
            ' Switching off drops suggestions but keeps the Items already loaded.
            If Not Value Then ClearAutoComplete()
        End Set
    End Property
    Private m_iMaxValues As Integer = 20
    Public Property MaxValues() As Integer
        Get
            Return m_iMaxValues
        End Get
        Set(ByVal Value As Integer)
            m_iMaxValues = Value
        End Set
    End Property
    Private Sub SetTipText()
        If String.IsNullOrEmpty(Me.Text) Then
            Me.Text = m_strTipText
            Me.ForeColor = Drawing.Color.DarkGray
        End If
    End Sub
    Private Sub ClearTipText()
        ' Only the text is compared, so a typed entry equal to the tip is cleared as well.
        If String.IsNullOrEmpty(Me.Text) OrElse Me.Text = m_strTipText Then
            Me.Text = String.Empty
            Me.ForeColor = System.Drawing.SystemColors.WindowText
        End If
    End Sub
    Private Function GetInputValuesFileName() As String
        ' UserDataDir 'Data', form 'frmMain' and control 'cboKey' give 'Data\frmMain.cboKey';
        ' TopLevelControl must be set when this runs.
        Return String.Format("{0}\{1}.{2}", m_strUserDataDir, Me.TopLevelControl.Name, Me.Name)
    End Function
    Private Function IsAutoComplete() As Boolean
        Return (Not String.IsNullOrEmpty(m_strUserDataDir)) AndAlso (m_bAutoComplete)
    End Function
    Private Sub SetAutoComplete()
        Dim sFileName As String = GetInputValuesFileName()
        Dim strAry As String() = CboInputManage.GetInputValues(sFileName)
        ' Empty or missing history leaves the current Items and suggestions untouched.
        If Not strAry Is Nothing AndAlso strAry.Length > 0 Then
            Dim lAsc As AutoCompleteStringCollection


            With Me
                ' Items is replaced wholesale, so entries added elsewhere are lost; BeginUpdate
                ' holds repainting until all are in.
                .BeginUpdate()
                .Items.Clear()
                .Items.AddRange(strAry)
                .EndUpdate()


                lAsc = New AutoCompleteStringCollection
                lAsc.AddRange(strAry)
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                .AutoCompleteSource = AutoCompleteSource.CustomSource
                .AutoCompleteCustomSource = lAsc
            End With
        End If
    End Sub
    Private Sub ClearAutoComplete()
        With Me
            .AutoCompleteMode = AutoCompleteMode.None
            .AutoCompleteSource = AutoCompleteSource.None
            .AutoCompleteCustomSource = Nothing
        End With
    End Sub
    Public Sub SaveInputValue()
        ' The placeholder is matched by text and grey colour together, so a tip-equal entry typed
        ' in normal colour is still saved.
        If IsAutoComplete() AndAlso Not (Me.Text = m_strTipText AndAlso Me.ForeColor = Drawing.Color.DarkGray) Then
            Dim sFileName As String = GetInputValuesFileName()
            Dim sInputValue As String = Me.Text

            CboInputManage.SaveInputValue(sFileName, sInputValue, m_iMaxValues)

            ' Reloading puts the new entry into the dropdown and the suggestions right away.
            SetAutoComplete()
        End If
    End Sub
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' Covers UserDataDir being set before the box was on a form, when the setter had to skip
        ' loading.
        If IsAutoComplete() AndAlso Me.TopLevelControl IsNot Nothing Then SetAutoComplete()
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        SetTipText()
        MyBase.OnLostFocus(e)
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ClearTipText()
        MyBase.OnGotFocus(e)
    End Sub
    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        ClearTipText()
        MyBase.OnDropDown(e)
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then SaveInputValue()
        MyBase.OnKeyDown(e)
    End Sub

End Class
