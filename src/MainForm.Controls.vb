Partial Public NotInheritable Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods in this partial class attach to these controls with Handles clauses.
    ''' Putting a new object into one of these fields moves those handlers to it and detaches them
    ''' from the old one.
    ''' </summary>
    Friend WithEvents SetFirstTabPage As TabPage
    Friend WithEvents GetFifthTabPage As TabPage
    Friend WithEvents GetThirdTabPage2 As TabPage
    Friend WithEvents GetImportDialog As OpenFileDialog
    Friend WithEvents GetNodeTree As TreeView
    Friend WithEvents GetSecondNodeTree As TreeView
    Friend WithEvents GetTreeGroup As GroupBox
    Friend WithEvents GetInfoPanel As HostedPanel
    Friend WithEvents GetTabOneControlA As HostedPanel
    Friend WithEvents GetTabOneControlB As HostedPanel
    Friend WithEvents GetTabOneControlC As HostedPanel
    Friend WithEvents GetTabThreeControl As HostedPanel
    Friend WithEvents GetTabFiveControl As HostedPanel
    ''' <summary>
    ''' DoWork on these workers runs on a thread-pool thread, so it must not touch this form's
    ''' controls. ProgressChanged and RunWorkerCompleted come back on the UI thread only when
    ''' RunWorkerAsync is called from that thread.
    ''' </summary>
    Friend WithEvents GetSecondImportWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GetSaveWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GetOptionsGroup As GroupBox
    Friend WithEvents GetDetailsGroup As GroupBox
    Friend WithEvents GetActionsGroup As GroupBox
    Friend WithEvents GetLocationComboBox As ComboBox
    Friend WithEvents GetOpenButton As Button
    Friend WithEvents SaveButton As Button
    Friend WithEvents GetRefreshButton As Button
    Friend WithEvents GetListGroup As GroupBox
    Friend WithEvents GetMainListView As ListView
    Friend WithEvents GetSecondImportDialog As OpenFileDialog
    Friend WithEvents GetImportWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GetSideGroup As GroupBox
    Friend WithEvents GetSideListView As ListView
    Friend WithEvents GetNameColumn As ColumnHeader
    Friend WithEvents GetSizeColumn As ColumnHeader
    Friend WithEvents GetSmallImages As ImageList
    Friend WithEvents GetRecentListView As ListView
    Friend WithEvents GetLibraryListView As ListView
    Friend WithEvents GetHistoryListView As ListView
    Friend WithEvents GetQueueListView As ListView
    Friend WithEvents GetArchiveListView As ListView
    Friend WithEvents GetTrashListView As ListView
    Friend WithEvents GetLargeImages As ImageList
    Friend WithEvents GetListContextMenu As ContextMenuStrip
    Friend WithEvents GetOpenMenuItem As ToolStripMenuItem
    Friend WithEvents GetSaveMenuItem As ToolStripMenuItem
    Friend WithEvents GetExitMenuItem As ToolStripMenuItem
    Friend WithEvents GetCopyMenuItem As ToolStripMenuItem
    Friend WithEvents GetTreeContextMenu As ContextMenuStrip
    Friend WithEvents GetDeleteMenuItem As ToolStripMenuItem
    Friend WithEvents GetRenameMenuItem As ToolStripMenuItem
    Friend WithEvents GetPasteMenuItem As ToolStripMenuItem
    Friend WithEvents GetDateColumn As ColumnHeader
    Friend WithEvents GetTypeColumn As ColumnHeader
    Friend WithEvents GetLowerToolStrip As StatusStrip
    Friend WithEvents GetUpperToolStrip As ToolStrip
    Friend WithEvents GetStatusLabel As ToolStripStatusLabel
    Friend WithEvents GetProgressBar As ToolStripProgressBar
    Friend WithEvents GetSerialPort As System.IO.Ports.SerialPort
    Friend WithEvents GetDeviceListView As ListView
    Friend WithEvents GetTransferForm As TransferForm

End Class
