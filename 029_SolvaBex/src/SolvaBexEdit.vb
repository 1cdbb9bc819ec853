' Declares the controls and form-level state of a Windows Forms window: a MainMenu and several
' ContextMenus built from MenuItem objects, two ToolBars with their buttons, a StatusBar with
' panels, combo boxes, image lists, a timer and a hosted ActiveX cell control named mycell. Every
' Friend field is declared WithEvents. A method whose Handles clause names such a field is
' attached to whatever instance the field holds, and is moved to the new instance whenever the
' field is reassigned. The private fields after the region keep their values for the life of the
' form and are shared by all of its methods.
Partial Public Class SolvaBexEdit
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A MainMenu appears on the form only once it is assigned to the form's Menu property. Its
    ''' top-level MenuItem objects form the bar, and each nested MenuItems collection forms a
    ''' drop-down.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' A MenuItem that has child items raises Popup just before its drop-down opens. That is the
    ''' point at which its children's Enabled or Checked state can be set to match the current state
    ''' of the form.
    ''' </summary>
    Friend WithEvents mbiFile As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileClose As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Fields named MenuItem plus a number get their whole role from properties set during
    ''' initialization. For example, a MenuItem whose Text is a single hyphen is drawn as a
    ''' separator line, not as a clickable entry.
    ''' </summary>
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileSheetSaveAS As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImport As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpTXT As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpCSV As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpXLS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpMXLS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExport As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpTXT As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpCSV As System.Windows.Forms.MenuItem
    Friend WithEvents mbiExpHTML As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpXLS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpPDF As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFilePageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFilePrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileQuit As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditUnDo As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem73 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditSelPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditFind As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditReplace As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditGoto As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditClear As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditClearFormula As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditClearContext As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditClearFormat As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditSelAll As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormat As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatCell As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatSheetSize As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatRow As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatInsRow As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDelRow As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatAppRow As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatRowHeight As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatRowHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatRowUnHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatInsCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDelCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatAppCol As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatColWidth As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatColHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatColUnHidden As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDrawLine As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatInsPic As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDelPic As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatMerge As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem52 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatBestHeight As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatBestWidth As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem55 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatCellData As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormula As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormulaInput As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheet As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetRename As System.Windows.Forms.MenuItem
    Friend WithEvents mbiHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mbiHelpHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem72 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiHelpAbout As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu opens automatically for a control whose ContextMenu property refers to it, or
    ''' explicitly through Show with a control and a point. In both cases Popup is raised first, and
    ''' SourceControl tells which control the menu was opened for.
    ''' </summary>
    Friend WithEvents ContextMenuStats As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' MenuItem does not make sibling items exclusive, because RadioCheck only changes the check
    ''' glyph. If only one of TmbiPels and TmbiMm should appear checked, code must clear the other's
    ''' Checked itself.
    ''' </summary>
    Friend WithEvents TmbiPels As System.Windows.Forms.MenuItem
    Friend WithEvents TmbiMm As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuSheet As System.Windows.Forms.ContextMenu
    Friend WithEvents SmbiInsertSheet As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiDelSheet As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiAppSheet As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiRename As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiTaxis As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiSheetSize As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiDataSourse As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiProtect As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiRelease As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuUnit As System.Windows.Forms.ContextMenu
    Friend WithEvents CmbiCut As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiCopy As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiPlaster As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiSelectP As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormula As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiDelC As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiDelF As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiDelAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormatMerge As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormatSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormatCellData As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiUnitF As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiSuperL As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Controls pick ImageList entries by ImageIndex. Inserting or removing an image therefore
    ''' shifts every later index and changes the icons shown by any control using this list.
    ''' </summary>
    Friend WithEvents FileImg As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Parallel items in different menus, such as EmbiNet and DmbiNet, are distinct MenuItem
    ''' objects. One handler can serve several of them by listing each in its Handles clause, and
    ''' the sender argument then tells which one was clicked.
    ''' </summary>
    Friend WithEvents ContextMenuErasure As System.Windows.Forms.ContextMenu
    Friend WithEvents EmbiNet As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiOut As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiLeft As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiRight As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiUP As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiDown As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiInclined As System.Windows.Forms.MenuItem
    Friend WithEvents EmbiInclinedd As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuDraw As System.Windows.Forms.ContextMenu
    Friend WithEvents DmbiNet As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiOut As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiLeft As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiRight As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiUP As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiDown As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiInclined As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiInclinedd As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuCol As System.Windows.Forms.ContextMenu
    Friend WithEvents OmbiCut As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiCopy As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiPaste As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiSelPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiInsetCol As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiDelCol As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiAppCol As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiColWidth As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiBestWidth As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiHide As System.Windows.Forms.MenuItem
    Friend WithEvents OmbiUndoHide As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuRow As System.Windows.Forms.ContextMenu
    Friend WithEvents RmbiCut As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiCopy As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiPaste As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiSelPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiInsertSheet As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiDelSheet As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiAppSheet As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiColWidth As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiBestWidth As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiHide As System.Windows.Forms.MenuItem
    Friend WithEvents RmbiUndoHide As System.Windows.Forms.MenuItem
    Friend WithEvents LineImg As System.Windows.Forms.ImageList
    Friend WithEvents mbiSheetClearData As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetFillData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetDataSource As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem66 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetAppend As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetDel As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetIns As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem62 As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetProtected As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A StatusBar draws its Panels only when ShowPanels is True. When it is False, only the bar's
    ''' own Text is shown and changes to a panel's Text stay invisible.
    ''' </summary>
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents SBarPalPlace As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBarPal1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBarPal2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBarPal3 As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' A ToolBar raises one ButtonClick event for all of its buttons and passes the pressed button
    ''' in e.Button. A handler tells buttons apart by comparing that reference with the button
    ''' fields declared here.
    ''' </summary>
    Friend WithEvents ToolBarFormat As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' Numbered ToolBarButton fields, like the numbered menu items, take their appearance entirely
    ''' from properties such as Style. A Style of Separator gives a gap in the bar instead of a
    ''' pressable button.
    ''' </summary>
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton16 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton17 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton18 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton19 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton20 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton21 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton22 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton23 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' ToolBarButton has no Click event of its own, so WithEvents on a button exposes only the
    ''' component's Disposed event. Presses of this button and the other named buttons arrive
    ''' through the owning ToolBar's ButtonClick.
    ''' </summary>
    Friend WithEvents ToolBBig As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBInclined As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBLine As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBBackColor As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBFontColor As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton24 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBShow As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBLeft As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBCenter As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBRight As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBMid As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton25 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton26 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton27 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton28 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton29 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBDrawLine As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBUndoDraw As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton30 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' ButtonClick identifies the button by reference. If one of these button fields is replaced
    ''' with a new instance that is not also added to the bar's Buttons collection, a handler ends
    ''' up comparing against an object the user can never press.
    ''' </summary>
    Friend WithEvents StandardBar As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBpriView As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBpaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBGoon As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBFind As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBnet As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBApeak As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBLevel As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBHideLine As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' ComboBox raises SelectedIndexChanged for changes made in code as well as by the user. Any
    ''' method that sets SelectedIndex here therefore also runs the handlers, unless it guards
    ''' against that.
    ''' </summary>
    Friend WithEvents ComBoxFind As System.Windows.Forms.ComboBox
    Friend WithEvents ComboImage As ZALRETO.comboEX.ComboImage
    ''' <summary>
    ''' When DropDownStyle allows typing, Text can hold a value that is not in Items, and
    ''' SelectedIndex is then -1. Reading the current choice from SelectedIndex alone can miss typed
    ''' input.
    ''' </summary>
    Friend WithEvents ComBoxSize As System.Windows.Forms.ComboBox
    Friend WithEvents ComBoxFont As System.Windows.Forms.ComboBox
    Friend WithEvents ComBoxZone As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop, so its handler
    ''' may touch controls directly. A slow handler freezes the window, and missed intervals are not
    ''' queued up and replayed later.
    ''' </summary>
    Friend WithEvents TimerUndo As System.Windows.Forms.Timer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents mbiFilePrintSelect As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' This is an AxHost-based ActiveX wrapper. Its properties and methods throw
    ''' InvalidActiveXStateException until the underlying control has been created, and hosting it
    ''' requires the form's thread to be a single-threaded apartment.
    ''' </summary>
    Friend WithEvents mycell As AxCELL50Lib.AxCell

#End Region

    ''' <summary>
    ''' Starts as Nothing. Calling String members on it before anything is assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Private m_strLastError As String
    ''' <summary>
    ''' Starts False when the form is constructed. Being a field, it keeps whatever value the last
    ''' method set for as long as the form instance lives.
    ''' </summary>
    Private m_bEdit As Boolean
    ''' <summary>
    ''' Created in Sub New, before InitializeComponent.
    ''' </summary>
    Private m_clsCell As CellOperation
    ''' <summary>
    ''' Nothing until a method assigns it, so code that builds a path or title from it must handle
    ''' the unassigned case. Every method of the form sees the same value.
    ''' </summary>
    Private m_fileName As String
    ''' <summary>
    ''' Starts False. FontFlag and UnitFlag are plain Booleans with no change notification, so
    ''' setting one does not by itself update any control.
    ''' </summary>
    Private FontFlag As Boolean
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until it is assigned or sized with ReDim. UBound
    ''' or indexing before then throws, and ReDim without Preserve discards earlier contents.
    ''' </summary>
    Private ParamArr() As Object
    ''' <summary>
    ''' Starts False like the other Boolean fields and persists across calls until a method resets
    ''' it.
    ''' </summary>
    Private m_bIsFillSheet As Boolean
    ''' <summary>
    ''' If DalteTia.PrintMargin is a class, this starts as Nothing and must be created before its
    ''' members are used. If it is a structure, every member starts at its default value and each
    ''' assignment copies the whole value.
    ''' </summary>
    Private m_pPrintMargin As DalteTia.PrintMargin
    ''' <summary>
    ''' StartCol, EndCol, StartRow and EndRow all start at 0 and are separate fields. A method
    ''' describing a new range must set all four, because any it skips keep the values left by the
    ''' previous operation.
    ''' </summary>
    Private StartCol As Integer
    Private EndCol As Integer
    Private StartRow As Integer
    Private EndRow As Integer
    ''' <summary>
    ''' A form-level Integer whose value persists between calls. It is shared by every method that
    ''' uses it, including a method called from inside another method's loop over it, which would
    ''' change that loop's position.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' dblWidths and dblHeights start at 0.0 and keep their values between calls. Code that adds to
    ''' them must reset them first if it needs a fresh total.
    ''' </summary>
    Private dblWidths As Double
    Private dblHeights As Double
    ''' <summary>
    ''' Starts False and, like FontFlag, changes nothing on screen unless a method reads it and acts
    ''' on it.
    ''' </summary>
    Private UnitFlag As Boolean

End Class
