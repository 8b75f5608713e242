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
        UpperToolStrip = New ToolStrip With {.Dock = DockStyle.Top}
        AddHandler UpperToolStrip.MouseDown, AddressOf DragWindowOnMouseDown
        ImportMediaButton = New Button With {.Text = StringTable.GetString(-151340012), .AutoSize = True}
        AddHandler ImportMediaButton.Click, Sub() MediaImportDialog.ShowDialog()
        ImportPackagesButton = New Button With {.Text = StringTable.GetString(-151340013), .AutoSize = True}
        AddHandler ImportPackagesButton.Click, AddressOf ShowPackageImportDialog
        RefreshButton = New Button With {.Text = StringTable.GetString(-151340014), .AutoSize = True}
        AddHandler RefreshButton.Click, Sub() ScanDrives()
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        buttons.Controls.AddRange({ImportMediaButton, ImportPackagesButton, RefreshButton})
        ActionsGroup = New GroupBox With {.Dock = DockStyle.Top, .Height = 60}
        ActionsGroup.Controls.Add(buttons)

        ' Bottom: status and progress.
        StatusLabel = New ToolStripStatusLabel(StringTable.GetString(-151325140))
        StatusProgressBar = New ToolStripProgressBar()
        LowerToolStrip = New StatusStrip()
        LowerToolStrip.Items.AddRange(New ToolStripItem() {StatusLabel, StatusProgressBar})

        ' Right: the info panel with one sub-panel per control group.
        MediaInfoPanelA = NewInfoPanel(-151340003)
        MediaInfoPanelB = NewInfoPanel(-151340003)
        MediaInfoPanelC = NewInfoPanel(-151340003)
        PackagesInfoPanel = NewInfoPanel(-151340005)
        DevicesInfoPanel = NewInfoPanel(-151340007)
        InfoPanel = New HostedPanel With {.Dock = DockStyle.Right, .Width = 150, .Visible = False}
        InfoPanel.Controls.AddRange({DevicesInfoPanel, PackagesInfoPanel, MediaInfoPanelC, MediaInfoPanelB, MediaInfoPanelA})

        ' The media lists' menu.
        PlayMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340015), Nothing, AddressOf AddSelectedToPlaylist)
        CopyMediaToDeviceMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340016), Nothing, AddressOf CopySelectedMediaToDevice)
        CopyMediaToLocalMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340017), Nothing, AddressOf CopySelectedMediaToLocal)
        DeleteMediaMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340018), Nothing, AddressOf DeleteSelectedMedia)
        MediaContextMenu = New ContextMenuStrip(components)
        MediaContextMenu.Items.AddRange(New ToolStripItem() {PlayMenuItem, CopyMediaToDeviceMenuItem, CopyMediaToLocalMenuItem, DeleteMediaMenuItem})
        AddHandler MediaContextMenu.Opening, AddressOf PrepareContextMenu

        ' The package lists' menu.
        CopyPackagesToDeviceMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340016), Nothing, AddressOf CopySelectedToRemote)
        CopyPackagesToLocalMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340017), Nothing, AddressOf CopySelectedToLocal)
        DeletePackagesMenuItem = New ToolStripMenuItem(StringTable.GetString(-151340018), Nothing, AddressOf DeleteSelectedPackages)
        PackageContextMenu = New ContextMenuStrip(components)
        PackageContextMenu.Items.AddRange(New ToolStripItem() {CopyPackagesToDeviceMenuItem, CopyPackagesToLocalMenuItem, DeletePackagesMenuItem})
        AddHandler PackageContextMenu.Opening, AddressOf PrepareContextMenu

        ' The six media lists: three of the computer, three of the device.
        LocalVideoListView = New ListView
        LocalMusicListView = New ListView
        LocalPicturesListView = New ListView
        DeviceVideoListView = New ListView
        DeviceMusicListView = New ListView
        DevicePicturesListView = New ListView
        For Each list As ListView In {LocalVideoListView, LocalMusicListView, LocalPicturesListView, DeviceVideoListView, DeviceMusicListView, DevicePicturesListView}
            list.View = View.List
            list.Dock = DockStyle.Fill
            list.AllowDrop = True
            list.ContextMenuStrip = MediaContextMenu
            AddHandler list.DoubleClick, AddressOf AddSelectedOnDoubleClick
            AddHandler list.KeyDown, AddressOf DeleteMediaOnKeyDown
        Next
        For Each list As ListView In {LocalVideoListView, LocalMusicListView, LocalPicturesListView}
            AddHandler list.ItemDrag, AddressOf BeginLocalMediaDrag
            AddHandler list.DragEnter, AddressOf AcceptDragIntoLocalMedia
            AddHandler list.DragDrop, AddressOf DropIntoLocalMedia
        Next
        For Each list As ListView In {DeviceVideoListView, DeviceMusicListView, DevicePicturesListView}
            AddHandler list.ItemDrag, AddressOf BeginDeviceMediaDrag
            AddHandler list.DragEnter, AddressOf AcceptDragIntoDeviceMedia
            AddHandler list.DragDrop, AddressOf DropIntoDeviceMedia
        Next
        LocalVideoTabPage = NewPage(-151340008, LocalVideoListView)
        LocalMusicTabPage = NewPage(-151340009, LocalMusicListView)
        LocalPicturesTabPage = NewPage(-151340010, LocalPicturesListView)
        DeviceVideoTabPage = NewPage(-151340008, DeviceVideoListView)
        DeviceMusicTabPage = NewPage(-151340009, DeviceMusicListView)
        DevicePicturesTabPage = NewPage(-151340010, DevicePicturesListView)
        LocalMediaTabControl = New TabControl With {.Dock = DockStyle.Fill}
        LocalMediaTabControl.TabPages.AddRange({LocalVideoTabPage, LocalMusicTabPage, LocalPicturesTabPage})
        DeviceMediaTabControl = New TabControl With {.Dock = DockStyle.Fill}
        DeviceMediaTabControl.TabPages.AddRange({DeviceVideoTabPage, DeviceMusicTabPage, DevicePicturesTabPage})
        DeviceMediaGroupBox = New GroupBox With {.Text = StringTable.GetString(-151340011), .Dock = DockStyle.Right, .Width = 400}
        DeviceMediaGroupBox.Controls.Add(DeviceMediaTabControl)

        ' The device's data folders.
        FolderTreeView = New TreeView With {.Dock = DockStyle.Fill}
        DeviceFolderGroup = New GroupBox With {.Text = StringTable.GetString(-151340011), .Dock = DockStyle.Fill}
        DeviceFolderGroup.Controls.Add(FolderTreeView)

        ' The package lists.
        SmallImages = New ImageList(components) With {.ColorDepth = ColorDepth.Depth32Bit}
        LocalPackageListView = NewPackageList()
        AddHandler LocalPackageListView.ItemDrag, AddressOf BeginDragLocalItems
        AddHandler LocalPackageListView.DragEnter, AddressOf AcceptDragIntoLocal
        AddHandler LocalPackageListView.DragDrop, AddressOf DropIntoLocal
        DevicePackageListView = NewPackageList()
        AddHandler DevicePackageListView.ItemDrag, AddressOf BeginDragRemoteItems
        AddHandler DevicePackageListView.DragEnter, AddressOf AcceptDragIntoRemote
        AddHandler DevicePackageListView.DragDrop, AddressOf DropIntoRemote
        DevicePackageGroup = New GroupBox With {.Text = StringTable.GetString(-151340011), .Dock = DockStyle.Right, .Width = 400}
        DevicePackageGroup.Controls.Add(DevicePackageListView)

        ' Locations and devices.
        LocationComboBox = New ComboBox With {.Dock = DockStyle.Top}
        DevicesListView = New ListView With {.View = View.Details, .Dock = DockStyle.Fill}
        DevicesListView.Columns.Add(StringTable.GetString(-151325392), 200)
        DevicesListView.Columns.Add(StringTable.GetString(-151325381), 200)

        ' The player.
        MediaPlayer = New AxWMPLib.AxWindowsMediaPlayer With {.Dock = DockStyle.Fill}

        Dim mainTabs As New TabControl With {.Dock = DockStyle.Fill}
        mainTabs.TabPages.AddRange({NewPage(-151340002, MediaPlayer), NewPage(-151340003, LocalMediaTabControl, DeviceMediaGroupBox),
                                    NewPage(-151340004, DeviceFolderGroup), NewPage(-151340005, LocalPackageListView, DevicePackageGroup),
                                    NewPage(-151340006, LocationComboBox), NewPage(-151340007, DevicesListView)})
        AddHandler mainTabs.SelectedIndexChanged, AddressOf UpdateControlVisibility

        ' Dialogs, workers, the serial port and the transfers.
        MediaImportDialog = New OpenFileDialog With {.Multiselect = True}
        AddHandler MediaImportDialog.FileOk, AddressOf StartMediaImport
        MediaImportWorker = New System.ComponentModel.BackgroundWorker
        AddHandler MediaImportWorker.DoWork, AddressOf ImportMediaFiles
        AddHandler MediaImportWorker.RunWorkerCompleted, AddressOf ShowMediaImportComplete
        PackageImportDialog = New OpenFileDialog With {.Multiselect = True}
        AddHandler PackageImportDialog.FileOk, AddressOf StartPackageImport
        PackageImportWorker = New System.ComponentModel.BackgroundWorker
        AddHandler PackageImportWorker.DoWork, AddressOf ImportPackageFiles
        AddHandler PackageImportWorker.RunWorkerCompleted, AddressOf ShowPackageImportComplete
        SerialPort = New System.IO.Ports.SerialPort(components)
        TransferForm = New TransferForm With {.Owner = Me}
        AddHandler TransferForm.QueueEmptied, Sub() ScanDrives()

        ' Docking runs from the last control added to the first.
        Me.Controls.AddRange({mainTabs, InfoPanel, ActionsGroup, UpperToolStrip, LowerToolStrip})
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
                                       .SmallImageList = SmallImages, .ContextMenuStrip = PackageContextMenu}
        list.Columns.Add(StringTable.GetString(-151340019), 200)
        list.Columns.Add(StringTable.GetString(-151340020), 300)
        AddHandler list.KeyDown, AddressOf DeletePackagesOnKeyDown
        Return list
    End Function

End Class
