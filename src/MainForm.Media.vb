' Manages the media and package panes of the main form. It lists video, music, picture and package
' files from folders on the computer and, while a device is attached, from matching device
' folders, and it copies files between the two sides. Every copy is queued as a FileTransfer on
' TransferForm.TransferQueue, whether it comes from an import dialog, a context-menu command or a
' drag and drop, and its destination is the target folder joined with the source file name. List
' rows keep the file's full path in sub-item 1, which the playback, copy, delete and drag handlers
' all read back. Imports set a progress message, let a BackgroundWorker queue the chosen files and
' reset the message on completion, while deletes remove files directly and then rebuild the lists.
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gates every scan of the device folders in RefreshMediaLists and RefreshPackageLists; while
    ''' False the device lists are cleared but never refilled.
    ''' </summary>
    Dim DeviceAttached As Boolean
    ''' <summary>
    ''' Computer-side folders, scanned to fill the local lists and used as destinations by imports,
    ''' by drops on the computer lists and by device-to-computer copies.
    ''' </summary>
    Dim VideoDirectory As DirectoryInfo
    Dim AudioDirectory As DirectoryInfo
    Dim ImageDirectory As DirectoryInfo
    Dim PackageDirectory As DirectoryInfo
    ''' <summary>
    ''' Device-side counterparts, read by the refresh methods only when DeviceAttached is True and
    ''' used as destinations for computer-to-device copies and drops.
    ''' </summary>
    Dim DeviceVideoDirectory As DirectoryInfo
    Dim DeviceAudioDirectory As DirectoryInfo
    Dim DeviceImageDirectory As DirectoryInfo
    Dim DevicePackageDirectory As DirectoryInfo

    ''' <summary>
    ''' Platform declaration of the shell32 ExtractIcon function, which returns a handle to the icon
    ''' at the given index in a file.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ExtractIcon")>
    Private Shared Function ExtractIcon(ByVal hInstance As IntPtr, ByVal fileName As String, ByVal iconIndex As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Shows the start-of-import progress text and hands the queuing to MediaImportWorker so the UI
    ''' thread is not held. RunWorkerAsync throws if the worker is still busy from an earlier
    ''' import. The CancelEventArgs is never set, so the triggering event is never cancelled here.
    ''' </summary>
    Private Sub StartMediaImport(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        SetProgress(StringTable.GetString(-151324964), 0, StringTable.GetString(-151324950))
        MediaImportWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The extension is lowercased before matching, so its case does not
    ''' matter. Two extensions route to VideoDirectory and one each to audio and images; any other
    ''' file is skipped silently. Example: a chosen file D:\in\clip.ext is queued to
    ''' VideoDirectory.FullName\clip.ext if ".ext" is one of the video cases.
    ''' </summary>
    Private Sub ImportMediaFiles(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        For Each file As String In MediaImportDialog.FileNames
            Select Case Path.GetExtension(file).ToLower
                Case StringTable.GetString(-151324936), StringTable.GetString(-151325181)
                    TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(VideoDirectory.FullName, Path.GetFileName(file)), True))
                Case StringTable.GetString(-151325162)
                    TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(AudioDirectory.FullName, Path.GetFileName(file)), True))
                Case StringTable.GetString(-151325159)
                    TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(ImageDirectory.FullName, Path.GetFileName(file)), True))
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Runs once the worker has queued every chosen file and resets the progress text;
    ''' ShowPackageImportComplete uses the same two entries.
    ''' </summary>
    Private Sub ShowMediaImportComplete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        SetProgress(StringTable.GetString(-151325140), 0, StringTable.GetString(-151325135))
    End Sub

    ''' <summary>
    ''' All six lists are cleared first. When DeviceAttached is False, the device lists
    ''' therefore stay empty rather than stale.
    ''' </summary>
    Private Sub RefreshMediaLists()
        LocalVideoListView.Items.Clear()
        LocalMusicListView.Items.Clear()
        LocalPicturesListView.Items.Clear()
        DeviceVideoListView.Items.Clear()
        DeviceMusicListView.Items.Clear()
        DevicePicturesListView.Items.Clear()

        Dim mediaFile As FileInfo
        ' GetFiles with a pattern searches only the top folder. Video is scanned with two patterns
        ' in turn, so a file matching both would be listed twice. Each row holds the name as its
        ' text and the full path as sub-item 1. The last argument picks image 0 for video, 1 for
        ' music and 2 for pictures.
        For Each mediaFile In VideoDirectory.GetFiles(StringTable.GetString(-151325116))
            LocalVideoListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 0))
        Next
        For Each mediaFile In VideoDirectory.GetFiles(StringTable.GetString(-151325112))
            LocalVideoListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 0))
        Next
        For Each mediaFile In AudioDirectory.GetFiles(StringTable.GetString(-151325092))
            LocalMusicListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 1))
        Next
        For Each mediaFile In ImageDirectory.GetFiles(StringTable.GetString(-151325088))
            LocalPicturesListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 2))
        Next
        ' Device rows are built the same way, with the same patterns and image indexes as the
        ' computer rows, so the copy and drag handlers can treat both sides alike.
        If DeviceAttached Then
            For Each mediaFile In DeviceVideoDirectory.GetFiles(StringTable.GetString(-151325116))
                DeviceVideoListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 0))
            Next
            For Each mediaFile In DeviceVideoDirectory.GetFiles(StringTable.GetString(-151325112))
                DeviceVideoListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 0))
            Next
            For Each mediaFile In DeviceAudioDirectory.GetFiles(StringTable.GetString(-151325092))
                DeviceMusicListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 1))
            Next
            For Each mediaFile In DeviceImageDirectory.GetFiles(StringTable.GetString(-151325088))
                DevicePicturesListView.Items.Add(New ListViewItem(New String() {mediaFile.Name, mediaFile.FullName}, 2))
            Next
        End If
    End Sub


    ' ================ CONTEXT MENUS ================ 

    Private Sub AddSelectedToPlaylist(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' SourceControl is the control that opened MediaContextMenu, and the CType throws if it is
        ' not a ListView. The player's playlist is replaced, not extended, with one media item per
        ' selected row, built from the full path in sub-item 1, in selection order.
        Dim selection As ListView = CType(MediaContextMenu.SourceControl, ListView)
        MediaPlayer.currentPlaylist.clear()
        For Each itm As ListViewItem In selection.SelectedItems
            MediaPlayer.currentPlaylist.appendItem(MediaPlayer.newMedia(itm.SubItems(1).Text))
        Next
    End Sub

    Private Sub AddSelectedOnDoubleClick(sender As Object, e As System.EventArgs)
        MediaPlayer.currentPlaylist.clear()
        ' The item collection is read from the sender by a late-bound property lookup, so one
        ' handler serves whichever list fired. Each element must be a ListViewItem with a path in
        ' sub-item 1.
        For Each itm As ListViewItem In CallByName(sender, StringTable.GetString(-151325024), CallType.Get)
            MediaPlayer.currentPlaylist.appendItem(MediaPlayer.newMedia(itm.SubItems(1).Text))
        Next
    End Sub

    Private Sub CopySelectedMediaToDevice(sender As Object, e As System.EventArgs)
        Dim selection As ListView = CType(MediaContextMenu.SourceControl, ListView)
        ' Selections from any list other than the three computer lists enqueue nothing.
        For Each itm As ListViewItem In selection.SelectedItems
            ' The destination folder depends on which list opened the menu, and the file keeps its
            ' name. For example, a row with path C:\v\a.ext in LocalVideoListView is queued to
            ' DeviceVideoDirectory.FullName\a.ext. The lists are not refreshed here.
            If selection Is LocalVideoListView Then
                TransferForm.TransferQueue.Enqueue(New FileTransfer(itm.SubItems(1).Text, Path.Combine(DeviceVideoDirectory.FullName, Path.GetFileName(itm.SubItems(1).Text)), True))
            ElseIf selection Is LocalMusicListView Then
                TransferForm.TransferQueue.Enqueue(New FileTransfer(itm.SubItems(1).Text, Path.Combine(DeviceAudioDirectory.FullName, Path.GetFileName(itm.SubItems(1).Text)), True))
            ElseIf selection Is LocalPicturesListView Then
                TransferForm.TransferQueue.Enqueue(New FileTransfer(itm.SubItems(1).Text, Path.Combine(DeviceImageDirectory.FullName, Path.GetFileName(itm.SubItems(1).Text)), True))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirror of CopySelectedMediaToDevice: rows from the three device lists are queued into the
    ''' matching computer folders by file name, and rows from any other list queue nothing.
    ''' </summary>
    Private Sub CopySelectedMediaToLocal(sender As Object, e As System.EventArgs)
        Dim selection As ListView = CType(MediaContextMenu.SourceControl, ListView)
        For Each itm As ListViewItem In selection.SelectedItems
            If selection Is DeviceVideoListView Then
                TransferForm.TransferQueue.Enqueue(New FileTransfer(itm.SubItems(1).Text, Path.Combine(VideoDirectory.FullName, Path.GetFileName(itm.SubItems(1).Text)), True))
            ElseIf selection Is DeviceMusicListView Then
                TransferForm.TransferQueue.Enqueue(New FileTransfer(itm.SubItems(1).Text, Path.Combine(AudioDirectory.FullName, Path.GetFileName(itm.SubItems(1).Text)), True))
            ElseIf selection Is DevicePicturesListView Then
                TransferForm.TransferQueue.Enqueue(New FileTransfer(itm.SubItems(1).Text, Path.Combine(ImageDirectory.FullName, Path.GetFileName(itm.SubItems(1).Text)), True))
            End If
        Next
    End Sub

    Private Sub DeleteSelectedMedia(sender As Object, e As System.EventArgs)
        Dim selection As ListView = CType(MediaContextMenu.SourceControl, ListView)
        ' The playlist is emptied first, so the player lets go of a file it is playing.
        MediaPlayer.currentPlaylist.clear()
        For Each itm As ListViewItem In selection.SelectedItems
            ' File.Delete does not throw for a missing file, but it does throw for one that is
            ' locked. The lists are refreshed afterwards.
            File.Delete(itm.SubItems(1).Text)
        Next
        ' Rebuilds all six media lists so deleted rows disappear; the package lists are not
        ' touched.
        RefreshMediaLists()
    End Sub

    ''' <summary>
    ''' Same delete as DeleteSelectedMedia, but the rows come from the sender by late-bound lookup
    ''' rather than from the context menu, and any key other than Delete does nothing.
    ''' </summary>
    Private Sub DeleteMediaOnKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        'Referenced when KeyDown Event (eg: Delete Key)
        If e.KeyCode = Keys.Delete Then
            MediaPlayer.currentPlaylist.clear()
            For Each itm As ListViewItem In CallByName(sender, StringTable.GetString(-151325024), CallType.Get)
                File.Delete(itm.SubItems(1).Text)
            Next
            RefreshMediaLists()
        End If
    End Sub

    ''' <summary>
    ''' Drags from the three computer lists use the formats that AcceptDragIntoDeviceMedia and
    ''' DropIntoDeviceMedia test, so computer items can only be dropped on the device side. The keys
    ''' must match exactly or drops are refused.
    ''' </summary>
    Private Sub BeginLocalMediaDrag(list As System.Windows.Forms.ListView, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        Dim paths As New List(Of String)
        For Each itm As ListViewItem In list.SelectedItems
            paths.Add(itm.SubItems(1).Text)
        Next
        ' Each list uses the format key that AcceptDragIntoDeviceMedia tests, and lists other than
        ' the three computer lists start no drag. DoDragDrop does not return until the drag ends,
        ' and only Copy is offered.
        If list Is LocalVideoListView Then
            list.DoDragDrop(New DataObject(StringTable.GetString(-151325068), paths), DragDropEffects.Copy)
        ElseIf list Is LocalMusicListView Then
            list.DoDragDrop(New DataObject(StringTable.GetString(-151325062), paths), DragDropEffects.Copy)
        ElseIf list Is LocalPicturesListView Then
            list.DoDragDrop(New DataObject(StringTable.GetString(-151325303), paths), DragDropEffects.Copy)
        End If
    End Sub

    ''' <summary>
    ''' Handles drag feedback over the computer side. Formats are tested in the order video, music,
    ''' pictures, and the first match wins and switches the visible tab so the target list shows.
    ''' Data carrying none of the three keys gets None and cannot be dropped.
    ''' </summary>
    Private Sub AcceptDragIntoLocalMedia(sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(StringTable.GetString(-151325288)) Then
            LocalMediaTabControl.SelectedTab = LocalVideoTabPage
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325271)) Then
            LocalMediaTabControl.SelectedTab = LocalMusicTabPage
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325253)) Then
            LocalMediaTabControl.SelectedTab = LocalPicturesTabPage
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Tests formats in the same order as AcceptDragIntoLocalMedia, so the folder used matches the
    ''' tab that handler selected. Each dragged path is queued into that folder under its own file
    ''' name, and nothing is refreshed.
    ''' </summary>
    Private Sub DropIntoLocalMedia(sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(StringTable.GetString(-151325288)) Then
            ' GetData is late-bound here and yields the List(Of String) built in
            ' BeginLocalMediaDrag or BeginDeviceMediaDrag.
            For Each file As String In e.Data.GetData(StringTable.GetString(-151325288))
                TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(VideoDirectory.FullName, Path.GetFileName(file)), True))
            Next
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325271)) Then
            For Each file As String In e.Data.GetData(StringTable.GetString(-151325271))
                TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(AudioDirectory.FullName, Path.GetFileName(file)), True))
            Next
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325253)) Then
            For Each file As String In e.Data.GetData(StringTable.GetString(-151325253))
                TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(ImageDirectory.FullName, Path.GetFileName(file)), True))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirror of BeginLocalMediaDrag. These formats are the ones AcceptDragIntoLocalMedia and
    ''' DropIntoLocalMedia accept.
    ''' </summary>
    Private Sub BeginDeviceMediaDrag(list As System.Windows.Forms.ListView, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        Dim paths As New List(Of String)
        For Each itm As ListViewItem In list.SelectedItems
            paths.Add(itm.SubItems(1).Text)
        Next
        ' Device rows use the key set tested on the computer side, so device items can only be
        ' dropped on the computer lists.
        If list Is DeviceVideoListView Then
            list.DoDragDrop(New DataObject(StringTable.GetString(-151325288), paths), DragDropEffects.Copy)
        ElseIf list Is DeviceMusicListView Then
            list.DoDragDrop(New DataObject(StringTable.GetString(-151325271), paths), DragDropEffects.Copy)
        ElseIf list Is DevicePicturesListView Then
            list.DoDragDrop(New DataObject(StringTable.GetString(-151325253), paths), DragDropEffects.Copy)
        End If
    End Sub

    ''' <summary>
    ''' Device-side counterpart of AcceptDragIntoLocalMedia: it tests the keys BeginLocalMediaDrag
    ''' sets and switches DeviceMediaTabControl to the matching tab.
    ''' </summary>
    Private Sub AcceptDragIntoDeviceMedia(sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(StringTable.GetString(-151325068)) Then
            DeviceMediaTabControl.SelectedTab = DeviceVideoTabPage
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325062)) Then
            DeviceMediaTabControl.SelectedTab = DeviceMusicTabPage
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325303)) Then
            DeviceMediaTabControl.SelectedTab = DevicePicturesTabPage
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Queues each dragged path into the device folder for its format. Like the accept handler, it
    ''' checks video, then music, then pictures, so a data object carrying several keys only ever
    ''' uses the first match.
    ''' </summary>
    Private Sub DropIntoDeviceMedia(sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(StringTable.GetString(-151325068)) Then
            For Each file As String In e.Data.GetData(StringTable.GetString(-151325068))
                TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(DeviceVideoDirectory.FullName, Path.GetFileName(file)), True))
            Next
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325062)) Then
            For Each file As String In e.Data.GetData(StringTable.GetString(-151325062))
                TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(DeviceAudioDirectory.FullName, Path.GetFileName(file)), True))
            Next
        ElseIf e.Data.GetDataPresent(StringTable.GetString(-151325303)) Then
            For Each file As String In e.Data.GetData(StringTable.GetString(-151325303))
                TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(DeviceImageDirectory.FullName, Path.GetFileName(file)), True))
            Next
        End If
    End Sub

    Private Sub LoadSettingsXml()
        Dim settingsXml As New XmlDocument()
        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' while loading.
        settingsXml.XmlResolver = Nothing
        settingsXml.Load(StringTable.GetString(-151325227))
        ' Two XPath queries split the file into location entries and device entries.
        Dim locationNodes As XmlNodeList = settingsXml.SelectNodes(StringTable.GetString(-151325209))
        Dim deviceNodes As XmlNodeList = settingsXml.SelectNodes(StringTable.GetString(-151325420))

        Dim locationNode As XmlNode
        Dim deviceNode As XmlNode

        ' Locations are matched by their text, so a repeated location is added once, whether it
        ' repeats in the file or comes from an earlier load. Neither list is cleared first.
        For Each locationNode In locationNodes
            If Not LocationComboBox.Items.Contains(locationNode.InnerText) Then
                LocationComboBox.Items.Add(locationNode.InnerText)
            End If
        Next

        For Each deviceNode In deviceNodes
            ' Each device row takes the text of two child nodes as its columns. If either child is
            ' absent, SelectSingleNode returns Nothing and reading InnerText throws, which ends
            ' the load. Device rows are not checked for duplicates.
            DevicesListView.Items.Add(New ListViewItem(New String() {deviceNode.SelectSingleNode(StringTable.GetString(-151325392)).InnerText, deviceNode.SelectSingleNode(StringTable.GetString(-151325381)).InnerText}))
        Next

    End Sub


    Private Sub PrepareContextMenu(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Three late-bound property reads walk from the sender to a value compared with zero, and
        ' at zero the menu's opening is cancelled. The first read is compared with both package
        ' lists: from LocalPackageListView only the copy-to-device item shows, and from
        ' DevicePackageListView only copy-to-local. From any other control, both items keep their
        ' previous visibility.
        If Not (CallByName(CallByName(CallByName(sender, StringTable.GetString(-151324996), CallType.Get), StringTable.GetString(-151325024), CallType.Get), StringTable.GetString(-151324984), CallType.Get) = 0) Then
            If CallByName(sender, StringTable.GetString(-151324996), CallType.Get) Is LocalPackageListView Then
                CopyPackagesToDeviceMenuItem.Visible = True
                CopyPackagesToLocalMenuItem.Visible = False
            ElseIf CallByName(sender, StringTable.GetString(-151324996), CallType.Get) Is DevicePackageListView Then
                CopyPackagesToDeviceMenuItem.Visible = False
                CopyPackagesToLocalMenuItem.Visible = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub ShowPackageImportDialog(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens PackageImportDialog modally and returns only once it is closed.
        PackageImportDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same start sequence as StartMediaImport, with its own first progress entry. It throws if
    ''' PackageImportWorker is already running.
    ''' </summary>
    Private Sub StartPackageImport(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        SetProgress(StringTable.GetString(-151325365), 0, StringTable.GetString(-151324950))
        PackageImportWorker.RunWorkerAsync()
    End Sub

    Private Sub ImportPackageFiles(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Runs on PackageImportWorker's thread and reads the chosen names from
        ' PackageImportDialog.
        For Each file As String In PackageImportDialog.FileNames
            ' Every chosen file goes to PackageDirectory whatever its extension.
            TransferForm.TransferQueue.Enqueue(New FileTransfer(file, Path.Combine(PackageDirectory.FullName, Path.GetFileName(file)), True))
        Next
    End Sub

    Private Sub ShowPackageImportComplete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        SetProgress(StringTable.GetString(-151325140), 0, StringTable.GetString(-151325135))
    End Sub

    Private Sub RefreshPackageLists()
        ' Images are cleared along with both views, so every entry is reloaded through
        ' LoadPackageItem on each refresh.
        SmallImages.Images.Clear()
        LocalPackageListView.Items.Clear()
        DevicePackageListView.Items.Clear()

        ' Only the top folder is searched, using one pattern from the string table.
        For Each packageFile As FileInfo In PackageDirectory.GetFiles(StringTable.GetString(-151325336))
            ' The method on Items is called late-bound with whatever LoadPackageItem returns, so its
            ' type must suit that method.
            CallByName(LocalPackageListView.Items, StringTable.GetString(-151336092), CallType.Method, LoadPackageItem(packageFile.FullName))
        Next
        ' Device packages are loaded the same way, but only while DeviceAttached is True;
        ' otherwise the device view stays empty after the clear.
        If DeviceAttached Then
            For Each packageFile As FileInfo In DevicePackageDirectory.GetFiles(StringTable.GetString(-151325336))
                CallByName(DevicePackageListView.Items, StringTable.GetString(-151336092), CallType.Method, LoadPackageItem(packageFile.FullName))
            Next
        End If
    End Sub

End Class
