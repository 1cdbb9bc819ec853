' Declares a Windows Forms window that hosts a cell grid through the AxCell wrapper and surrounds
' it with commands: a main menu with items named for File, Edit, Format, Formula, Sheet and Help;
' four context menus; two toolbars; and combo boxes named for find, zone, font and size. Every
' control field is declared WithEvents, so form methods with a Handles clause receive that
' control's events and stay attached when the field is reassigned. After the control declarations
' comes the form's own working state: the Boolean m_bEdit, a CellOperation helper, two flags,
' start and end row and column indexes, a counter field i, and Double width and height values.
Partial Public Class SolvaBex
    Inherits System.Windows.Forms.Form


#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Container the Windows Forms designer uses to track components that are not controls, so they
    ''' can be disposed together with the form; it is typed as the IContainer interface, so any
    ''' container implementation fits.
    ''' </summary>
    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' The Ax prefix marks an AxHost wrapper around an ActiveX control from the CELL50 type
    ''' library, and the grid itself lives in that COM control, so the control must be registered on
    ''' the machine for the form to create it.
    ''' </summary>
    Friend WithEvents MyCell As AxCELL50Lib.AxCell
    ''' <summary>
    ''' Uses the classic MainMenu and MenuItem classes rather than MenuStrip; a MainMenu takes
    ''' effect only once it is assigned to the form's Menu property, and its items raise Click and
    ''' Popup rather than ToolStrip events.
    ''' </summary>
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' The numbered MenuItem fields from here through MenuItem74 have no descriptive names, so
    ''' their role follows only from their parent menu and Text; check both before reusing or
    ''' removing one.
    ''' </summary>
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' mbiFileImport and mbiFileExport go with the mbiFileImp and mbiFileExp items below, one for
    ''' each format in their names; the HTML item is named mbiExpHTML without the File part, so a
    ''' search for mbiFileExp misses it.
    ''' </summary>
    Friend WithEvents mbiFileImport As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem52 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem55 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem62 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem66 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem72 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem73 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Images in an ImageList are addressed by position, so inserting or removing an image shifts
    ''' the index of every image after it, and any button or item that selects an image by index
    ''' then shows a different picture.
    ''' </summary>
    Friend WithEvents FileImg As System.Windows.Forms.ImageList
    Friend WithEvents mbiFile As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileClose As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileSaveAs As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The casing differs from mbiFileSaveAs, but Visual Basic identifiers are case-insensitive, so
    ''' any spelling of this name refers to the same field.
    ''' </summary>
    Friend WithEvents mbiFileSheetSaveAS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpTXT As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpCSV As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpXLS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileImpMXLS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpTXT As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpCSV As System.Windows.Forms.MenuItem
    Friend WithEvents mbiExpHTML As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpXLS As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileExpPDF As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFilePageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFilePrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFileQuit As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditUnDo As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditSelPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditFind As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditReplace As System.Windows.Forms.MenuItem
    Friend WithEvents mbiEditGoto As System.Windows.Forms.MenuItem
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
    Friend WithEvents mbiFormatRowHeight As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatRowHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatRowUnHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDelCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatAppCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatColWidth As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatColHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatColUnHidden As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDrawLine As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatInsPic As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatDelPic As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatMerge As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatBestHeight As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatBestWidth As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatCellData As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormatInsCol As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormula As System.Windows.Forms.MenuItem
    Friend WithEvents mbiFormulaInput As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheet As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetRename As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetProtected As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetIns As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetDel As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetAppend As System.Windows.Forms.MenuItem
    Friend WithEvents mbiHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mbiHelpHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mbiHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetFillData As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetClearData As System.Windows.Forms.MenuItem
    Friend WithEvents mbiSheetDataSource As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The Cmbi items repeat cut, copy and paste-type commands that also exist in the Edit menu; a
    ''' classic MenuItem belongs to only one parent menu at a time, so each context menu needs its
    ''' own item objects instead of sharing the main menu's.
    ''' </summary>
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
    Friend WithEvents CmbiUnitF As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' ContextMenu is the classic counterpart of ContextMenuStrip; it appears either through a
    ''' control's ContextMenu property or through an explicit Show(control, point) call, which lets
    ''' one form choose among the unit, row, column and sheet menus.
    ''' </summary>
    Friend WithEvents ContextMenuUnit As System.Windows.Forms.ContextMenu
    Friend WithEvents CmbiSuperL As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The Rmbi fields that follow include RmbiInsertSheet, RmbiDelSheet and RmbiAppSheet, whose
    ''' names say sheet although they sit among the row items, so go by what their Click handlers do
    ''' rather than by these names.
    ''' </summary>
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
    ''' <summary>
    ''' The Ombi fields that follow name column actions; OmbiInsetCol is spelled without the r, so
    ''' search for that exact name when tracing its handler.
    ''' </summary>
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
    ''' <summary>
    ''' SmbiDataSourse keeps its own spelling and is a separate field from mbiSheetDataSource in the
    ''' main menu, so a change to one item does not reach the other.
    ''' </summary>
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
    Friend WithEvents SmbiProtect As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiRelease As System.Windows.Forms.MenuItem
    Friend WithEvents SmbiDataSourse As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormatMerge As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormatSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents CmbiFormatCellData As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Toolbar buttons raise no Click event of their own; the owning ToolBar raises ButtonClick,
    ''' and a handler tells the buttons apart by comparing e.Button with these fields, so renaming
    ''' or replacing a button field must be matched wherever those comparisons are made.
    ''' </summary>
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBpriView As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBpaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBGoon As System.Windows.Forms.ToolBarButton
    Friend WithEvents StandardBar As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBFind As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ComBoxFind As System.Windows.Forms.ComboBox
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBnet As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ComBoxZone As System.Windows.Forms.ComboBox
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton16 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton17 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton18 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton19 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton20 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton21 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ComBoxFont As System.Windows.Forms.ComboBox
    Friend WithEvents ToolBarButton22 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton23 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ComBoxSize As System.Windows.Forms.ComboBox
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
    ''' <summary>
    ''' Second toolbar, whose buttons are named for bold, italic, line, colour and alignment
    ''' actions; it raises its own ButtonClick, separate from the one raised by StandardBar, so its
    ''' buttons are told apart in that event.
    ''' </summary>
    Friend WithEvents ToolBarFormat As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBApeak As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBLevel As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBHideLine As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' The only control type here that comes neither from Windows Forms nor from the ActiveX
    ''' wrapper; its members and events are defined by the ZALRETO.comboEX library, not by the
    ''' standard ComboBox.
    ''' </summary>
    Friend WithEvents ComboImage As ZALRETO.comboEX.ComboImage
    Friend WithEvents ToolBarButton26 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton27 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton28 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton29 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' Second image list; the same positional rule holds, so reordering its images changes what
    ''' every index into it selects.
    ''' </summary>
    Friend WithEvents LineImg As System.Windows.Forms.ImageList
    Friend WithEvents ToolBDrawLine As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBUndoDraw As System.Windows.Forms.ToolBarButton
#End Region
    ''' <summary>
    ''' At class level Dim declares a Private field, and a Boolean field starts as False, so m_bEdit
    ''' reads False until some code of the form sets it.
    ''' </summary>
    Dim m_bEdit As Boolean

    ''' <summary>
    ''' Created in Sub New, before InitializeComponent.
    ''' </summary>
    Dim m_clsCell As CellOperation
    ''' <summary>
    ''' FontFlag and UnitFlag also start as False; as fields rather than locals, a value set while
    ''' one event is handled is still there when the next event runs.
    ''' </summary>
    Dim FontFlag As Boolean
    ''' <summary>
    ''' The four range indexes all start at 0, and nothing in their declarations keeps StartCol at
    ''' or below EndCol, or StartRow at or below EndRow; a For loop with the default step from a
    ''' larger start to a smaller end, such as For i = 5 To 3, runs zero times.
    ''' </summary>
    Dim StartCol As Int32
    Dim EndCol As Int32
    Dim StartRow As Int32
    Dim EndRow As Int32
    ''' <summary>
    ''' i is a field, not a local, so its value survives between calls and every method of this form
    ''' instance shares it; if a method loops on i and calls another method that also loops on i,
    ''' the first loop's counter is changed by the second.
    ''' </summary>
    Dim i As Int32
    ''' <summary>
    ''' As Double, dblWidths and dblHeights keep fractional sizes such as 12.75; assigning that
    ''' value to an Int32 with Option Strict off would round it to 13.
    ''' </summary>
    Dim dblWidths As Double
    Dim dblHeights As Double
    Dim UnitFlag As Boolean

End Class
