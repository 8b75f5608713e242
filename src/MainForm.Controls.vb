' Declares the main window's controls and components as WithEvents fields, so that methods
' elsewhere in this partial class can handle their events through Handles clauses.
Partial Public NotInheritable Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents FirstTabPage As TabPage
    Friend WithEvents DeviceMusicTabPage As TabPage
    Friend WithEvents DevicePicturesTabPage As TabPage
    ''' <summary>
    ''' Media and package imports each get their own dialog instance, so each one's filter and other
    ''' settings stay separate between uses.
    ''' </summary>
    Friend WithEvents MediaImportDialog As OpenFileDialog
    Friend WithEvents FolderTreeView As TreeView
    Friend WithEvents SecondNodeTree As TreeView
    Friend WithEvents TreeGroup As GroupBox
    Friend WithEvents InfoPanel As HostedPanel
    Friend WithEvents MediaInfoPanelA As HostedPanel
    Friend WithEvents MediaInfoPanelB As HostedPanel
    Friend WithEvents MediaInfoPanelC As HostedPanel
    Friend WithEvents PackagesInfoPanel As HostedPanel
    Friend WithEvents DevicesInfoPanel As HostedPanel
    ''' <summary>
    ''' A BackgroundWorker runs DoWork on a thread-pool thread. When it is started from the UI
    ''' thread, ProgressChanged and RunWorkerCompleted are raised back on that thread, so control
    ''' updates belong in those handlers. Calling RunWorkerAsync while IsBusy is true throws
    ''' InvalidOperationException.
    ''' </summary>
    Friend WithEvents PackageImportWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents SaveWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents OptionsGroup As GroupBox
    Friend WithEvents DeviceFolderGroup As GroupBox
    Friend WithEvents ActionsGroup As GroupBox
    Friend WithEvents LocationComboBox As ComboBox
    Friend WithEvents ImportMediaButton As Button
    Friend WithEvents ImportPackagesButton As Button
    Friend WithEvents RefreshButton As Button
    Friend WithEvents ListGroup As GroupBox
    Friend WithEvents LocalPackageListView As ListView
    Friend WithEvents PackageImportDialog As OpenFileDialog
    Friend WithEvents MediaImportWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents DevicePackageGroup As GroupBox
    Friend WithEvents DevicePackageListView As ListView
    Friend WithEvents NameColumn As ColumnHeader
    Friend WithEvents SizeColumn As ColumnHeader
    ''' <summary>
    ''' A ListView draws from SmallImageList in Details, List and SmallIcon views and from
    ''' LargeImageList in LargeIcon view. Items are matched to both lists by the same index or key,
    ''' so the two lists need images at matching positions.
    ''' </summary>
    Friend WithEvents SmallImages As ImageList
    Friend WithEvents LocalPicturesListView As ListView
    Friend WithEvents LocalMusicListView As ListView
    Friend WithEvents LocalVideoListView As ListView
    Friend WithEvents DeviceVideoListView As ListView
    Friend WithEvents DeviceMusicListView As ListView
    Friend WithEvents DevicePicturesListView As ListView
    Friend WithEvents LargeImages As ImageList
    Friend WithEvents MediaContextMenu As ContextMenuStrip
    Friend WithEvents CopyMediaToDeviceMenuItem As ToolStripMenuItem
    Friend WithEvents CopyMediaToLocalMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteMediaMenuItem As ToolStripMenuItem
    Friend WithEvents PlayMenuItem As ToolStripMenuItem
    Friend WithEvents PackageContextMenu As ContextMenuStrip
    Friend WithEvents CopyPackagesToDeviceMenuItem As ToolStripMenuItem
    Friend WithEvents CopyPackagesToLocalMenuItem As ToolStripMenuItem
    Friend WithEvents DeletePackagesMenuItem As ToolStripMenuItem
    Friend WithEvents DateColumn As ColumnHeader
    Friend WithEvents TypeColumn As ColumnHeader
    Friend WithEvents LowerToolStrip As StatusStrip
    Friend WithEvents UpperToolStrip As ToolStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents StatusProgressBar As ToolStripProgressBar
    ''' <summary>
    ''' SerialPort raises DataReceived on a secondary thread, so handlers must marshal through
    ''' Invoke or BeginInvoke before touching any control.
    ''' </summary>
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents DevicesListView As ListView
    ''' <summary>
    ''' Assigning a new object to a WithEvents field detaches its Handles-bound handlers from the
    ''' old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents TransferForm As TransferForm

End Class
