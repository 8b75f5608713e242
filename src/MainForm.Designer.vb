<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class MainForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.Text = StringTable.GetString(-151338087)
        Me.Size = New Size(900, 600)

        ' Top: the upper strip and the action buttons.
        GetUpperToolStrip = New ToolStrip With {.Dock = DockStyle.Top}
        AddHandler GetUpperToolStrip.MouseDown, AddressOf DragWindowOnMouseDown
        GetOpenButton = New Button With {.Text = StringTable.GetString(-151340012), .AutoSize = True}
        AddHandler GetOpenButton.Click, Sub() GetImportDialog.ShowDialog()
        SaveButton = New Button With {.Text = StringTable.GetString(-151340013), .AutoSize = True}
        AddHandler SaveButton.Click, AddressOf ShowImportDialog
        GetRefreshButton = New Button With {.Text = StringTable.GetString(-151340014), .AutoSize = True}
        AddHandler GetRefreshButton.Click, Sub() ScanDrives()
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        buttons.Controls.AddRange({GetOpenButton, SaveButton, GetRefreshButton})
        GetActionsGroup = New GroupBox With {.Dock = DockStyle.Top, .Height = 60}
        GetActionsGroup.Controls.Add(buttons)

        ' Bottom: status and progress.
        GetStatusLabel = New ToolStripStatusLabel(StringTable.GetString(-151325140))
        GetProgressBar = New ToolStripProgressBar()
        GetLowerToolStrip = New StatusStrip()
        GetLowerToolStrip.Items.AddRange(New ToolStripItem() {GetStatusLabel, GetProgressBar})

        ' Right: the info panel with one sub-panel per control group.
        GetTabOneControlA = NewInfoPanel(-151340003)
        GetTabOneControlB = NewInfoPanel(-151340003)
        GetTabOneControlC = NewInfoPanel(-151340003)
        GetTabThreeControl = NewInfoPanel(-151340005)
        GetTabFiveControl = NewInfoPanel(-151340007)
        GetInfoPanel = New HostedPanel With {.Dock = DockStyle.Right, .Width = 150, .Visible = False}
        GetInfoPanel.Controls.AddRange({GetTabFiveControl, GetTabThreeControl, GetTabOneControlC, GetTabOneControlB, GetTabOneControlA})

        ' The media lists' menu.
        GetCopyMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340015), Nothing, AddressOf AddSelectedToPlaylist)
        GetOpenMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340016), Nothing, AddressOf CopySelectedToSubfolders)
        GetSaveMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340017), Nothing, AddressOf CopySelectedToMainFolders)
        GetExitMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340018), Nothing, AddressOf DeleteSelectedFiles)
        GetListContextMenu = New ContextMenuStrip(components)
        GetListContextMenu.Items.AddRange(New ToolStripItem() {GetCopyMenuItem, GetOpenMenuItem, GetSaveMenuItem, GetExitMenuItem})
        AddHandler GetListContextMenu.Opening, AddressOf ValidateTabVisibility

        ' The package lists' menu.
        GetDeleteMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340016), Nothing, AddressOf CopySelectedToRemote)
        GetRenameMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340017), Nothing, AddressOf CopySelectedToLocal)
        GetPasteMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340018), Nothing, AddressOf DeleteSelectedFiles2)
        GetTreeContextMenu = New ContextMenuStrip(components)
        GetTreeContextMenu.Items.AddRange(New ToolStripItem() {GetDeleteMenuItem, GetRenameMenuItem, GetPasteMenuItem})
        AddHandler GetTreeContextMenu.Opening, AddressOf ValidateTabVisibility

        ' The six media lists: three of the computer, three of the device.
        GetHistoryListView = New ListView
        GetLibraryListView = New ListView
        GetRecentListView = New ListView
        GetQueueListView = New ListView
        GetArchiveListView = New ListView
        GetTrashListView = New ListView
        For Each list As ListView In {GetHistoryListView, GetLibraryListView, GetRecentListView, GetQueueListView, GetArchiveListView, GetTrashListView}
            list.View = View.List
            list.Dock = DockStyle.Fill
            list.AllowDrop = True
            list.ContextMenuStrip = GetListContextMenu
            AddHandler list.DoubleClick, AddressOf AddAllItemsToPlaylist
            AddHandler list.KeyDown, AddressOf DeleteOnKeyDown
        Next
        For Each list As ListView In {GetHistoryListView, GetLibraryListView, GetRecentListView}
            AddHandler list.ItemDrag, AddressOf BeginItemDrag
            AddHandler list.DragEnter, AddressOf UpdateDragEffect
            AddHandler list.DragDrop, AddressOf DropIntoMainFolders
        Next
        For Each list As ListView In {GetQueueListView, GetArchiveListView, GetTrashListView}
            AddHandler list.ItemDrag, AddressOf BeginSecondListDrag
            AddHandler list.DragEnter, AddressOf UpdateSecondListDragEffect
            AddHandler list.DragDrop, AddressOf DropIntoSubfolders
        Next
        GetSecondTabPage = NewPage(-151340008, GetHistoryListView)
        GetFirstTabPage = NewPage(-151340009, GetLibraryListView)
        GetThirdTabPage = NewPage(-151340010, GetRecentListView)
        GetFourthTabPage = NewPage(-151340008, GetQueueListView)
        GetFifthTabPage = NewPage(-151340009, GetArchiveListView)
        GetThirdTabPage2 = NewPage(-151340010, GetTrashListView)
        GetFirstTabControl = New TabControl With {.Dock = DockStyle.Fill}
        GetFirstTabControl.TabPages.AddRange({GetSecondTabPage, GetFirstTabPage, GetThirdTabPage})
        GetSecondTabControl = New TabControl With {.Dock = DockStyle.Fill}
        GetSecondTabControl.TabPages.AddRange({GetFourthTabPage, GetFifthTabPage, GetThirdTabPage2})
        GetTenthGroupBox = New GroupBox With {.Text = StringTable.GetString(-151340011), .Dock = DockStyle.Right, .Width = 400}
        GetTenthGroupBox.Controls.Add(GetSecondTabControl)

        ' The device's data folders.
        GetNodeTree = New TreeView With {.Dock = DockStyle.Fill}
        GetDetailsGroup = New GroupBox With {.Text = StringTable.GetString(-151340011), .Dock = DockStyle.Fill}
        GetDetailsGroup.Controls.Add(GetNodeTree)

        ' The package lists.
        GetSmallImages = New ImageList(components) With {.ColorDepth = ColorDepth.Depth32Bit}
        GetMainListView = NewPackageList()
        AddHandler GetMainListView.ItemDrag, AddressOf BeginDragLocalItems
        AddHandler GetMainListView.DragEnter, AddressOf AcceptDragIntoLocal
        AddHandler GetMainListView.DragDrop, AddressOf DropIntoLocal
        GetSideListView = NewPackageList()
        AddHandler GetSideListView.ItemDrag, AddressOf BeginDragRemoteItems
        AddHandler GetSideListView.DragEnter, AddressOf AcceptDragIntoRemote
        AddHandler GetSideListView.DragDrop, AddressOf DropIntoRemote
        GetSideGroup = New GroupBox With {.Text = StringTable.GetString(-151340011), .Dock = DockStyle.Right, .Width = 400}
        GetSideGroup.Controls.Add(GetSideListView)

        ' Locations and devices.
        GetLocationComboBox = New ComboBox With {.Dock = DockStyle.Top}
        GetDeviceListView = New ListView With {.View = View.Details, .Dock = DockStyle.Fill}
        GetDeviceListView.Columns.Add(StringTable.GetString(-151325392), 200)
        GetDeviceListView.Columns.Add(StringTable.GetString(-151325381), 200)

        ' The player.
        GetMediaPlayer = New AxWMPLib.AxWindowsMediaPlayer With {.Dock = DockStyle.Fill}

        Dim mainTabs As New TabControl With {.Dock = DockStyle.Fill}
        mainTabs.TabPages.AddRange({NewPage(-151340002, GetMediaPlayer), NewPage(-151340003, GetFirstTabControl, GetTenthGroupBox),
                                    NewPage(-151340004, GetDetailsGroup), NewPage(-151340005, GetMainListView, GetSideGroup),
                                    NewPage(-151340006, GetLocationComboBox), NewPage(-151340007, GetDeviceListView)})
        AddHandler mainTabs.SelectedIndexChanged, AddressOf UpdateControlVisibility

        ' Dialogs, workers, the serial port and the transfers.
        GetImportDialog = New OpenFileDialog With {.Multiselect = True}
        AddHandler GetImportDialog.FileOk, AddressOf StartImportWorker
        GetImportWorker = New System.ComponentModel.BackgroundWorker
        AddHandler GetImportWorker.DoWork, AddressOf ImportDroppedFiles
        AddHandler GetImportWorker.RunWorkerCompleted, AddressOf ShowImportComplete
        GetSecondImportDialog = New OpenFileDialog With {.Multiselect = True}
        AddHandler GetSecondImportDialog.FileOk, AddressOf StartSecondImportWorker
        GetSecondImportWorker = New System.ComponentModel.BackgroundWorker
        AddHandler GetSecondImportWorker.DoWork, AddressOf ImportSelectedFiles
        AddHandler GetSecondImportWorker.RunWorkerCompleted, AddressOf ShowSecondImportComplete
        GetSerialPort = New System.IO.Ports.SerialPort(components)
        GetTransferForm = New TransferForm With {.Owner = Me}
        AddHandler GetTransferForm.QueueEmptied, Sub() ScanDrives()

        ' Docking runs from the last control added to the first.
        Me.Controls.AddRange({mainTabs, GetInfoPanel, GetActionsGroup, GetUpperToolStrip, GetLowerToolStrip})
    End Sub

    Private Function NewPage(ByVal textId As Integer, ByVal ParamArray controls() As Control) As TabPage
        Dim page As New TabPage(StringTable.GetString(textId))
        page.Controls.AddRange(controls)
        Return page
    End Function

    Private Function NewInfoPanel(ByVal textId As Integer) As HostedPanel
        Dim panel As New HostedPanel With {.Dock = DockStyle.Top, .Height = 30}
        panel.Controls.Add(New Label With {.Text = StringTable.GetString(textId), .Dock = DockStyle.Fill})
        Return panel
    End Function

    Private Function NewPackageList() As ListView
        Dim list As New ListView With {.View = View.Details, .Dock = DockStyle.Fill, .FullRowSelect = True, .AllowDrop = True,
                                       .SmallImageList = GetSmallImages, .ContextMenuStrip = GetTreeContextMenu}
        list.Columns.Add(StringTable.GetString(-151340019), 200)
        list.Columns.Add(StringTable.GetString(-151340020), 300)
        AddHandler list.KeyDown, AddressOf DeleteOnDeleteKey
        Return list
    End Function

End Class
