Partial Class SolvaBexI
     Inherits System.Windows.Forms.Form

	Friend WithEvents DmbiInclinedd As System.Windows.Forms.MenuItem
	Friend WithEvents ContextMenuErasure As System.Windows.Forms.ContextMenu
	Friend WithEvents EmbiNet As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiOut As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiLeft As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiRight As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiUP As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiDown As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiInclined As System.Windows.Forms.MenuItem
	Friend WithEvents EmbiInclinedd As System.Windows.Forms.MenuItem
	Friend WithEvents TimerUndo As System.Windows.Forms.Timer
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents SBarPalPlace As System.Windows.Forms.StatusBarPanel
	Friend WithEvents SBarPal1 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents SBarPal2 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents SBarPal3 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents ContextMenuStats As System.Windows.Forms.ContextMenu
	Friend WithEvents TmbiPels As System.Windows.Forms.MenuItem
	Friend WithEvents TmbiMm As System.Windows.Forms.MenuItem
	Friend WithEvents ToolBarButton31 As System.Windows.Forms.ToolBarButton
	Friend WithEvents ToolBStart As System.Windows.Forms.ToolBarButton
    Friend WithEvents comTJLB As System.Windows.Forms.ComboBox
    Friend WithEvents lst统计表 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnADD_LB As System.Windows.Forms.Button
    Friend WithEvents btn_DEL_LB As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents txtAdd As System.Windows.Forms.TextBox
	Friend WithEvents MyCell As AxCELL50Lib.AxCell

	Friend WithEvents SmbiFillSheet As System.Windows.Forms.MenuItem

End Class
