Partial Class PreciseProject
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents tvMemory As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlMemory As System.Windows.Forms.Panel
    Friend WithEvents lblLoaded As System.Windows.Forms.Label
    Friend WithEvents cmMemory As System.Windows.Forms.ContextMenu
    Friend WithEvents MemoryRemove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MemorySaveFlash As System.Windows.Forms.MenuItem
    Friend WithEvents MemorySavePC As System.Windows.Forms.MenuItem
    Friend WithEvents tbSaveMemory As System.Windows.Forms.ToolBarButton
    Friend WithEvents TimerKeepAlive As System.Windows.Forms.Timer
    Friend WithEvents FileSelectProject As System.Windows.Forms.MenuItem
    Friend WithEvents FileCopyProject As System.Windows.Forms.MenuItem
    Friend WithEvents FileSetProjectPath As System.Windows.Forms.MenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FileRecentProjects As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory1 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory2 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory3 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory4 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents FileImport As System.Windows.Forms.MenuItem
    Friend WithEvents FileExport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem

End Class
