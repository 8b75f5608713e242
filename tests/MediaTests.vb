''' <summary>
''' Drives the form's media tabs on the UI thread: importing files into video, music and picture
''' folders by extension, playing, copying between the computer and device lists, deleting, dragging
''' and the transfer queue. Each test makes real files, triggers the form, then waits with RunUntil
''' for background copies before checking folders and list views. Device files live under absolute
''' folders such as /VIDEO and /MUSIC.
''' </summary>
Public Class MediaTests
    Inherits FormFixture

    Private ReadOnly Videos As String = Path.Combine(Root, "VIDEOS")
    Private ReadOnly Music As String = Path.Combine(Root, "MUSIC")

    <Fact>
    Public Sub ImportRoutesByExtensionAndSkipsOthers()
        OnUi(Sub()
                 Dim source As String = Path.Combine(Root, "in")
                 ' F.AVI beside a.avi shows below that extension matching ignores case; e.txt
                 ' belongs to no media tab.
                 Choose(Form.MediaImportDialog, MakeFile(source, "a.avi"), MakeFile(source, "b.mp4"), MakeFile(source, "c.mp3"),
                        MakeFile(source, "d.jpg"), MakeFile(source, "e.txt"), MakeFile(source, "F.AVI"))
                 ' Checked before RunUntil, so the busy text and marquee must appear as soon as
                 ' the dialog returns.
                 Assert.Equal("Importing media files...", Form.StatusLabel.Text)
                 Assert.Equal(ProgressBarStyle.Marquee, Form.StatusProgressBar.Style)
                 RunUntil(Function() Form.LocalVideoListView.Items.Count = 2 AndAlso Form.StatusLabel.Text = "Ready")
                 Assert.Equal({"F.AVI", "a.avi", "b.mp4"}, Directory.GetFiles(Videos).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
                 Assert.Equal("c.mp3", Form.LocalMusicListView.Items(0).Text)
                 Assert.Equal("d.jpg", Form.LocalPicturesListView.Items(0).Text)
                 ' Three videos plus c.mp3 and d.jpg make 5, so the .txt was copied nowhere.
                 Assert.Equal(5, Directory.GetFiles(Root, "*", SearchOption.AllDirectories).Count(Function(f) Not f.Contains("/in/")))
             End Sub)
    End Sub

    <Fact>
    Public Sub PlayReplacesThePlaylistWithTheSelection()
        OnUi(Sub()
                 MakeFile(Music, "x.mp3")
                 MakeFile(Music, "y.mp3")
                 Form.RefreshButton.PerformClick()
                 Form.MediaPlayer.Items.Add("old")
                 SelectAll(Form.LocalMusicListView)
                 Assert.True(ClickMenu(Form.LocalMusicListView, Form.PlayMenuItem))
                 ' Sorted because selection order is not asserted; "old" is gone, so Play replaces
                 ' the playlist.
                 Assert.Equal({"x.mp3", "y.mp3"}, Form.MediaPlayer.Items.Cast(Of Object).Select(Function(m) m.ToString()).OrderBy(Function(n) n))

                 ' Double-clicking the same selection still leaves two items, so it replaces too
                 ' rather than appending.
                 Raise(Form.LocalMusicListView, "OnDoubleClick", EventArgs.Empty)
                 Assert.Equal(2, Form.MediaPlayer.Items.Count)
             End Sub)
    End Sub

    <Fact>
    Public Sub CopiesGoToTheOtherSideOnly()
        OnUi(Sub()
                 Device("attach")
                 MakeFile(Videos, "v.avi")
                 MakeFile("/VIDEO", "w.mp4")
                 Form.RefreshButton.PerformClick()
                 SelectAll(Form.LocalVideoListView)
                 SelectAll(Form.DeviceVideoListView)
                 ClickMenu(Form.LocalVideoListView, Form.CopyMediaToDeviceMenuItem)
                 ' Copying the device list to the device must add nothing, since the wait expects
                 ' exactly two items per side; click results go unchecked here.
                 ClickMenu(Form.DeviceVideoListView, Form.CopyMediaToDeviceMenuItem)
                 ClickMenu(Form.DeviceVideoListView, Form.CopyMediaToLocalMenuItem)
                 RunUntil(Function() Form.LocalVideoListView.Items.Count = 2 AndAlso Form.DeviceVideoListView.Items.Count = 2)
                 Assert.True(File.Exists("/VIDEO/v.avi"))
                 Assert.True(File.Exists(Path.Combine(Videos, "w.mp4")))
             End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesFilesAndEmptiesThePlaylist()
        OnUi(Sub()
                 MakeFile(Music, "x.mp3")
                 MakeFile(Videos, "v.avi")
                 Form.RefreshButton.PerformClick()
                 Form.MediaPlayer.Items.Add("old")
                 SelectAll(Form.LocalMusicListView)
                 ' Deleting the music also empties the player, including the unrelated "old"
                 ' entry.
                 Assert.True(ClickMenu(Form.LocalMusicListView, Form.DeleteMediaMenuItem))
                 Assert.False(File.Exists(Path.Combine(Music, "x.mp3")))
                 Assert.Empty(Form.LocalMusicListView.Items)
                 Assert.Empty(Form.MediaPlayer.Items)

                 SelectAll(Form.LocalVideoListView)
                 ' The Delete key is a second route to the same deletion.
                 Raise(Form.LocalVideoListView, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                 Assert.False(File.Exists(Path.Combine(Videos, "v.avi")))
                 Assert.Empty(Form.LocalVideoListView.Items)
             End Sub)
    End Sub

    <Fact>
    Public Sub DropsSwitchTheTabAndCopyOrAreRefused()
        OnUi(Sub()
                 Device("attach")
                 Dim song As String = MakeFile(Music, "x.mp3")
                 ' Allowed effect Copy, current effect None, so the Copy asserted below must come
                 ' from the drag-enter handler.
                 Dim drop As New DragEventArgs(New DataObject("LocalMusic", New List(Of String) From {song}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                 Form.RefreshButton.PerformClick()
                 Raise(Form.DeviceMusicListView, "OnDragEnter", drop)
                 Assert.Equal(DragDropEffects.Copy, drop.Effect)
                 ' Entering the device music list also switches the device tabs to the music page.
                 Assert.Same(Form.DeviceMusicTabPage, Form.DeviceMediaTabControl.SelectedTab)
                 Raise(Form.DeviceMusicListView, "OnDragDrop", drop)
                 RunUntil(Function() Form.DeviceMusicListView.Items.Count = 1)
                 Assert.True(File.Exists("/MUSIC/x.mp3"))

                 ' A computer list refuses its own side's drag and any other data.
                 For Each data As DataObject In {New DataObject("LocalMusic", New List(Of String)), New DataObject(DataFormats.FileDrop, {song})}
                     ' Effect starts as Copy, so asserting None proves the handler clears it.
                     Dim refused As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                     Raise(Form.LocalMusicListView, "OnDragEnter", refused)
                     Assert.Equal(DragDropEffects.None, refused.Effect)
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub FailedTransferIsReportedAndTheRestCopy()
        OnUi(Sub()
                 Dim target As String = MakeFile(Videos, "b.avi")
                 ' This source does not exist, so the transfer fails; the next one must still
                 ' overwrite b.avi.
                 Form.TransferForm.TransferQueue.Enqueue(New FileTransfer(Path.Combine(Root, "gone.avi"), Path.Combine(Videos, "a.avi"), True))
                 Form.TransferForm.TransferQueue.Enqueue(New FileTransfer(MakeFile(Root, "new.avi"), target, True))
                 ' One item means only b.avi exists; a.avi was never created.
                 RunUntil(Function() Form.LocalVideoListView.Items.Count = 1)
                 ' The file's text names its source, which is how this confirms new.avi overwrote
                 ' b.avi.
                 Assert.Equal("new.avi", File.ReadAllText(target))
                 ' The transfer window stays shown after the failure.
                 Assert.True(Form.TransferForm.Visible)
             End Sub)
    End Sub

End Class
