Partial Class SolvaBex
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolBarButton30 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ContextMenuDraw As System.Windows.Forms.ContextMenu
    Friend WithEvents DmbiNet As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiOut As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiLeft As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiRight As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiUP As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiDown As System.Windows.Forms.MenuItem
    Friend WithEvents DmbiInclined As System.Windows.Forms.MenuItem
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
    Friend WithEvents mbiPrintSelect As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBStart As System.Windows.Forms.ToolBarButton
End Class
