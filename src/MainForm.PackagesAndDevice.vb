' Manages zip packages and the attached device for the main form. Package lists show items built
' from each zip's info entry and icon, and a column holding the file path. Copy, drag and drop and
' delete act on that path. Copies go through the transfer queue, and deletes are followed by a
' list refresh. Drive scans, triggered at load and by device-change window messages, set the
' device folders and enable the device controls. Settings are read from a registry key and local
' folders are created at load; at close, connections are shut and the location list is written
' back to the same key.
Imports Ionic.Zip
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class MainForm
    Inherits Form

    ''' <summary>
    ''' Opened or created by LoadSettings and closed by SaveLocationsAndClose, so both must run in
    ''' that order for the key to be usable.
    ''' </summary>
    Private _settingsKey As Microsoft.Win32.RegistryKey
    ''' <summary>
    ''' Built only at close by appending each location with the separator; it starts as Nothing, so
    ''' an empty combo box leaves it unset.
    ''' </summary>
    Private _savedPaths As String
    ''' <summary>
    ''' Drive root of the detected device, or String.Empty after a scan that found none.
    ''' </summary>
    Private _rootPath As String
    ''' <summary>
    ''' Created at load so that SendLine and the closing handlers can test Connected before any
    ''' connection is made.
    ''' </summary>
    Private _client As System.Net.Sockets.TcpClient
    Private _stream As System.Net.Sockets.NetworkStream
    Private _deviceDataDirectory As System.IO.DirectoryInfo

#Region " Packages "

#Region " Load Package "

    ''' <summary>
    ''' Reads the info entry and the icon of a zip package and returns a list item for it.
    ''' </summary>
    ''' <param name="filePath">Specifies the zip package.</param>
    Private Function LoadPackageItem(ByVal filePath As String)
        ' Title, description and icon name stay Nothing when the info entry lacks the matching
        ' line.
        Dim line As String
        Dim infoStream As New System.IO.MemoryStream
        Dim iconStream As New IO.MemoryStream
        Dim zip As ZipFile
        Dim reader As IO.StreamReader
        Dim title As String = Nothing
        Dim description As String = Nothing
        Dim iconName As String = Nothing

        ' The icon's entry name is only known after the info entry is parsed, so the archive is
        ' walked twice.
        zip = New ZipFile(filePath)
        Try
            For Each entry As ZipEntry In zip
                Select Case entry.FileName
                    Case StringTable.GetString(-151325316)
                        entry.Extract(infoStream)
                        infoStream.Seek(0, IO.SeekOrigin.Begin)
                        reader = New IO.StreamReader(infoStream)
                        ' Each line is tested against three markers in order; a line matching the
                        ' first is not checked for the others, and a later matching line
                        ' overwrites an earlier value.
                        Do While reader.Peek <> -1
                            line = reader.ReadLine
                            If line.Contains(StringTable.GetString(-151325545)) Then
                                ' The marker pattern is removed from the line, and what remains
                                ' becomes the value.
                                title = Regex.Replace(line, StringTable.GetString(-151325535), String.Empty)
                            ElseIf line.Contains(StringTable.GetString(-151325507)) Then
                                description = Regex.Replace(line, StringTable.GetString(-151325495), String.Empty)
                            ElseIf line.Contains(StringTable.GetString(-151325465)) Then
                                iconName = Regex.Replace(line, StringTable.GetString(-151325455), String.Empty)
                            End If
                        Loop
                End Select
            Next
            ' When no icon line was found, iconName is Nothing and no entry matches, so iconStream
            ' stays empty.
            For Each entry As ZipEntry In zip
                Select Case entry.FileName
                    Case iconName
                        entry.Extract(iconStream)
                        ' Rewound like the info stream, so the image is read from its start.
                        iconStream.Seek(0, IO.SeekOrigin.Begin)
                End Select
            Next
        Finally
            ' Only the archive is released here; both memory streams live on, and the icon stream
            ' must stay open because an image loaded from a stream reads from it later.
            zip.Dispose()
        End Try
        ' With no icon entry or an empty one, the zip file's associated shell icon is used.
        If iconStream.Length > 0 Then
            Me.SmallImages.Images.Add(Image.FromStream(iconStream))
        Else
            Me.SmallImages.Images.Add(Icon.ExtractAssociatedIcon(filePath))
        End If
        ' The image just added is the last in the list, so its index is Count - 1; the third
        ' column holds the zip path, which every copy, drag and delete handler reads.
        Return New ListViewItem(New String() {title, description, filePath}, Me.SmallImages.Images.Count - 1)
    End Function

#End Region

#Region " Copy Files "

    ''' <summary>
    ''' Copies selected device packages into the local package folder; the transfer queue does the
    ''' actual copying.
    ''' </summary>
    Private Sub CopySelectedToLocal(ByVal sender As Object, ByVal e As EventArgs)
        For Each item As ListViewItem In Me.DevicePackageListView.SelectedItems
            ' The copy keeps the source file name inside the package folder.
            Call Me.TransferForm.TransferQueue.Enqueue(New FileTransfer(item.SubItems(2).Text, IO.Path.Combine(Me.PackageDirectory.FullName, IO.Path.GetFileName(item.SubItems(2).Text)), True))
        Next
    End Sub

    ''' <summary>
    ''' The mirror of CopySelectedToLocal: local packages go into the device package folder, keeping
    ''' their file names.
    ''' </summary>
    Private Sub CopySelectedToRemote(ByVal sender As Object, ByVal e As EventArgs)
        For Each item As ListViewItem In Me.LocalPackageListView.SelectedItems
            Call Me.TransferForm.TransferQueue.Enqueue(New FileTransfer(item.SubItems(2).Text, IO.Path.Combine(Me.DevicePackageDirectory.FullName, IO.Path.GetFileName(item.SubItems(2).Text)), True))
        Next
    End Sub

#End Region

#Region " Delete Files "

    ''' <summary>
    ''' The context menu's SourceControl tells which of the two lists was right-clicked, so one
    ''' handler serves both.
    ''' </summary>
    Private Sub DeleteSelectedPackages(ByVal sender As Object, ByVal e As EventArgs)
        Dim list As ListView = CType(Me.PackageContextMenu.SourceControl, ListView)

        For Each item As ListViewItem In list.SelectedItems
            ' File.Delete does nothing when the file is already gone. The lists are refreshed
            ' afterwards.
            IO.File.Delete(item.SubItems(2).Text)
        Next
        Me.RefreshPackageLists()
    End Sub

    ''' <summary>
    ''' Same deletion as the context menu but from the Delete key; the sender is bound late and must
    ''' be a ListView.
    ''' </summary>
    Private Sub DeletePackagesOnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            For Each item As ListViewItem In sender.SelectedItems
                IO.File.Delete(item.SubItems(2).Text)
            Next
            Me.RefreshPackageLists()
        End If
    End Sub

#End Region

#Region " Drag & Drop "

    ''' <summary>
    ''' Packs the selected paths as a list of strings under the local-list format, which only the
    ''' remote list accepts.
    ''' </summary>
    Private Sub BeginDragLocalItems(ByVal list As ListView, ByVal e As ItemDragEventArgs)
        Dim paths As New List(Of String)
        For Each item As ListViewItem In list.SelectedItems
            paths.Add(item.SubItems(2).Text)
        Next
        list.DoDragDrop(New DataObject(StringTable.GetString(-151325668), paths), DragDropEffects.Copy)
    End Sub

    ''' <summary>
    ''' Accepts only the format set by the remote list, so a drop back onto the list it came from
    ''' shows no effect.
    ''' </summary>
    Private Sub AcceptDragIntoLocal(ByVal sender As Object, ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(StringTable.GetString(-151325652)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub DropIntoLocal(ByVal sender As Object, ByVal e As DragEventArgs)
        ' The drop data is the List(Of String) built in BeginDragRemoteItems, read back as an
        ' IEnumerable.
        For Each path As String In CType(e.Data.GetData(StringTable.GetString(-151325652)), IEnumerable)
            Call Me.TransferForm.TransferQueue.Enqueue(New FileTransfer(path, IO.Path.Combine(Me.PackageDirectory.FullName, IO.Path.GetFileName(path)), True))
        Next
    End Sub

    ''' <summary>
    ''' Uses the format that AcceptDragIntoLocal checks for, pairing remote drags with the local
    ''' list.
    ''' </summary>
    Private Sub BeginDragRemoteItems(ByVal list As ListView, ByVal e As ItemDragEventArgs)
        Dim paths As New List(Of String)
        For Each item As ListViewItem In list.SelectedItems
            paths.Add(item.SubItems(2).Text)
        Next
        list.DoDragDrop(New DataObject(StringTable.GetString(-151325652), paths), DragDropEffects.Copy)
    End Sub

    ''' <summary>
    ''' Accepts only what BeginDragLocalItems puts on the clipboard, so the remote list cannot
    ''' receive its own items.
    ''' </summary>
    Private Sub AcceptDragIntoRemote(ByVal sender As Object, ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(StringTable.GetString(-151325668)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Each dropped local path is queued to the device package folder under its own file name.
    ''' </summary>
    Private Sub DropIntoRemote(ByVal sender As Object, ByVal e As DragEventArgs)
        For Each path As String In CType(e.Data.GetData(StringTable.GetString(-151325668)), IEnumerable)
            Call Me.TransferForm.TransferQueue.Enqueue(New FileTransfer(path, IO.Path.Combine(Me.DevicePackageDirectory.FullName, IO.Path.GetFileName(path)), True))
        Next
    End Sub

#End Region

#End Region

#Region " Check Disks "

    ''' <summary>
    ''' The first drive holding the marker file is taken as the device; drives checked before it
    ''' pass through the Else branch, but the match then overwrites that state. If no drive matches,
    ''' the last iteration leaves the device state cleared and its controls disabled.
    ''' </summary>
    Private Sub ScanDrives()
        ' The search runs on every call, so a removed device is let go, and refreshing the
        ' lists follows.
        For Each drive As String In IO.Directory.GetLogicalDrives
            If IO.File.Exists(drive & StringTable.GetString(-151325633)) Then
                Me._rootPath = drive
                Me.DeviceAttached = True
                ' All device folders hang off the detected root, so they change together when
                ' another drive is found.
                Me.DeviceVideoDirectory = New System.IO.DirectoryInfo(System.IO.Path.Combine(Me._rootPath, StringTable.GetString(-151325624)))
                Me.DeviceAudioDirectory = New System.IO.DirectoryInfo(System.IO.Path.Combine(Me._rootPath, StringTable.GetString(-151325603)))
                Me.DeviceImageDirectory = New System.IO.DirectoryInfo(System.IO.Path.Combine(Me._rootPath, StringTable.GetString(-151325598)))
                Me._deviceDataDirectory = New System.IO.DirectoryInfo(System.IO.Path.Combine(Me._rootPath, StringTable.GetString(-151325584)))
                Me.DevicePackageDirectory = New System.IO.DirectoryInfo(System.IO.Path.Combine(Me._rootPath, StringTable.GetString(-151323763)))
                Me.DeviceFolderGroup.Enabled = True
                Me.DeviceMediaGroupBox.Enabled = True
                Me.CopyMediaToDeviceMenuItem.Enabled = True
                Me.DevicePackageGroup.Enabled = True
                Me.CopyPackagesToDeviceMenuItem.Enabled = True
                Exit For
            Else
                Me._rootPath = String.Empty
                Me.DeviceAttached = False
                Me.DeviceFolderGroup.Enabled = False
                Me.DeviceMediaGroupBox.Enabled = False
                Me.CopyMediaToDeviceMenuItem.Enabled = False
                Me.DevicePackageGroup.Enabled = False
                Me.CopyPackagesToDeviceMenuItem.Enabled = False
            End If
        Next
        ' Runs whether or not a device was found, so the lists are cleared on removal as well as
        ' filled on arrival.
        Me.RefreshFolderLists()
        Me.RefreshMediaLists()
        Me.RefreshPackageLists()
    End Sub

    Private Sub RefreshFolderLists()
        Me.FolderTreeView.Nodes.Clear()
        If Me.DeviceAttached Then
            ' Lists only the first level of subfolders under the device data folder, by name.
            For Each folder As IO.DirectoryInfo In Me._deviceDataDirectory.GetDirectories()
                Me.FolderTreeView.Nodes.Add(folder.Name)
            Next
        End If
    End Sub

#End Region

#Region " Progress Report "

    ''' <summary>
    ''' A mode string that matches no case leaves the bar's style as it was; two of the three modes
    ''' give Blocks. The value must lie within the bar's Minimum and Maximum.
    ''' </summary>
    Private Sub SetProgress(ByVal text As String, ByVal value As Integer, ByVal mode As String)
        Me.StatusLabel.Text = text
        Me.StatusProgressBar.Value = value

        Select Case mode
            Case StringTable.GetString(-151323759)
                Me.StatusProgressBar.Style = ProgressBarStyle.Blocks
            Case StringTable.GetString(-151324950)
                Me.StatusProgressBar.Style = ProgressBarStyle.Marquee
            Case StringTable.GetString(-151325135)
                Me.StatusProgressBar.Style = ProgressBarStyle.Blocks
        End Select
    End Sub

#End Region

#Region " Info Tabs "

    Private Sub UpdateControlVisibility(sender As Object, e As EventArgs)
        ' Tab index picks the info panel group: 1 shows the three media panels, 3 the packages
        ' panel and 5 the devices panel. Any other index, such as 0 or 2, hides the whole info
        ' area.
        Select Case sender.SelectedIndex
            Case 1
                Me.InfoPanel.Visible = True
                Me.MediaInfoPanelA.Visible = True
                Me.MediaInfoPanelB.Visible = True
                Me.MediaInfoPanelC.Visible = True
                Me.PackagesInfoPanel.Visible = False
                Me.DevicesInfoPanel.Visible = False
            Case 3
                Me.InfoPanel.Visible = True
                Me.MediaInfoPanelA.Visible = False
                Me.MediaInfoPanelB.Visible = False
                Me.MediaInfoPanelC.Visible = False
                Me.PackagesInfoPanel.Visible = True
                Me.DevicesInfoPanel.Visible = False
            Case 5
                Me.InfoPanel.Visible = True
                Me.MediaInfoPanelA.Visible = False
                Me.MediaInfoPanelB.Visible = False
                Me.MediaInfoPanelC.Visible = False
                Me.PackagesInfoPanel.Visible = False
                Me.DevicesInfoPanel.Visible = True
            Case Else
                Me.InfoPanel.Visible = False
                Me.MediaInfoPanelA.Visible = False
                Me.MediaInfoPanelB.Visible = False
                Me.MediaInfoPanelC.Visible = False
                Me.DevicesInfoPanel.Visible = False
                Me.PackagesInfoPanel.Visible = False
        End Select
    End Sub

#End Region

#Region " Send Functions "

    ''' <summary>
    ''' The serial port takes priority over TCP, and when neither is open the text is silently
    ''' dropped.
    ''' </summary>
    Private Sub SendLine(ByVal text As String)
        If Me.SerialPort.IsOpen Then
            Me.SerialPort.WriteLine(text)
        ElseIf Me._client.Connected Then
            ' ASCII encoding turns non-ASCII characters into question marks; the line ends with
            ' Environment.NewLine, while the serial path uses the port's own NewLine setting.
            Dim data() As Byte = System.Text.Encoding.ASCII.GetBytes(text & Environment.NewLine)
            Me._stream.Write(data, 0, data.Length)
        End If
    End Sub

#End Region

#Region " Status Messages "

    ''' <summary>
    ''' Returns the status message for the given group and number.
    ''' </summary>
    ''' <param name="group">Specifies the message group.</param>
    ''' <param name="number">Specifies the message number.</param>
    Private Function LookupStatusMessage(ByVal group As String, ByVal number As Integer)
        ' An unknown group or number falls through to the default message at the end; for example,
        ' the second group with number 3 returns it.
        Select Case group
            Case StringTable.GetString(-151336576)
                Select Case number
                    Case 1
                        Return StringTable.GetString(-151323726)
                    Case 2
                        Return StringTable.GetString(-151323717)
                    Case 3
                        Return StringTable.GetString(-151323700)
                    Case 4
                        Return StringTable.GetString(-151323691)
                    Case 5
                        Return StringTable.GetString(-151323682)
                End Select
            Case StringTable.GetString(-151336886)
                Select Case number
                    Case 1
                        Return StringTable.GetString(-151323673)
                    Case 2
                        Return StringTable.GetString(-151323672)
                End Select
        End Select
        Return StringTable.GetString(-151323663)
    End Function

#End Region

#Region " Copy Folders "

    ''' <summary>
    ''' Queues copies of all files of the specified folder and its subfolders.
    ''' </summary>
    ''' <param name="source">Specifies the folder to be copied.</param>
    ''' <param name="target">Specifies the location where the files will be copied to.</param>
    Private Sub CopyDirectoryRecursive(source As String, target As String)
        Dim entries() As String
        Dim percent As Integer

        ' A trailing separator is ensured, because file and folder names are appended to target by
        ' plain concatenation below.
        If target(target.Length - 1) <> IO.Path.DirectorySeparatorChar Then target = target & IO.Path.DirectorySeparatorChar
        ' The target is created even when the source holds no files, so empty folders are
        ' reproduced.
        If Not IO.Directory.Exists(target) Then IO.Directory.CreateDirectory(target)

        ' Files and subfolders come back together, so entries.Length counts both when each file's
        ' share of the progress is computed.
        entries = IO.Directory.GetFileSystemEntries(source)

        For Each entry As String In entries
            If IO.Directory.Exists(entry) Then
                ' Subfolders recurse with their own local percent, so the bar restarts for each
                ' folder level.
                Call Me.CopyDirectoryRecursive(entry, target & IO.Path.GetFileName(entry))
            Else
                Call Me.TransferForm.TransferQueue.Enqueue(New FileTransfer(entry, target & IO.Path.GetFileName(entry), True))
                ' Integer division: with 3 entries each file adds 33, reaching 99; with more than
                ' 100 entries each share is 0.
                percent += 100 \ entries.Length
                Call Me.SetProgress(StringTable.GetString(-151323655), percent, StringTable.GetString(-151323759))
            End If
        Next

    End Sub

#End Region

#Region " Loading "

    ''' <summary>
    ''' Restores the saved locations, sets up the local folders and the settings file, then looks
    ''' for a device.
    ''' </summary>
    Private Sub LoadSettings(sender As Object, e As EventArgs) Handles Me.Load
        ' CreateSubKey opens the key when it already exists, so the same key serves both reading
        ' here and writing at close.
        Me._settingsKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(StringTable.GetString(-151340000))
        Dim saved As String = CStr(Me._settingsKey.GetValue(StringTable.GetString(-151330736)))
        ' VB treats an empty string as equal to Nothing, so a missing or empty value adds no
        ' locations.
        If saved <> Nothing Then Me.LocationComboBox.Items.AddRange(saved.Split(StringTable.GetString(-151327804).ToCharArray()))
        Me._client = New System.Net.Sockets.TcpClient()

        Me.VideoDirectory = New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.MyVideos))
        Me.AudioDirectory = New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.MyMusic))
        Me.ImageDirectory = New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
        Me.PackageDirectory = New IO.DirectoryInfo(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), StringTable.GetString(-151340001)))
        ' DirectoryInfo.Create does nothing for a folder that already exists, so this runs safely
        ' on every start.
        For Each folder As IO.DirectoryInfo In {Me.VideoDirectory, Me.AudioDirectory, Me.ImageDirectory, Me.PackageDirectory}
            folder.Create()
        Next

        ' The file is written from the embedded resource only once and at a relative path, so it
        ' lands in the current working directory; LoadSettingsXml is called after it.
        If Not IO.File.Exists(StringTable.GetString(-151325227)) Then
            IO.File.WriteAllBytes(StringTable.GetString(-151325227), LocalizedResources.GetBinaryResource())
        End If
        Me.LoadSettingsXml()
        ' Scanning last means the device lists are filled after the local folders exist.
        Me.ScanDrives()
    End Sub

#End Region

#Region " Closing "

    ''' <summary>
    ''' Asks for confirmation when a connection is still open.
    ''' </summary>
    Private Sub ConfirmCloseIfConnected(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Or evaluates both sides; answering No cancels the close and leaves both connections
        ' open.
        If Me.SerialPort.IsOpen Or Me._client.Connected Then
            If MessageBox.Show(StringTable.GetString(-151323880), StringTable.GetString(-151338087), MessageBoxButtons.YesNo) = DialogResult.No Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Closes the connections and saves the list of paths.
    ''' </summary>
    Private Sub SaveLocationsAndClose(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs after FormClosing was not cancelled.
        If Me.SerialPort.IsOpen Then
            Me.SerialPort.Close()
        End If
        If Me._client.Connected Then
            Me._client.Close()
        End If

        ' Each location is followed by the separator, so the joined string ends with one.
        For Each item As String In Me.LocationComboBox.Items
            Me._savedPaths &= item & StringTable.GetString(-151327804)
        Next

        If Me._savedPaths <> Nothing Then
            ' TrimEnd removes trailing pipe characters before the list is stored under the value
            ' name LoadSettings reads and splits.
            Me._savedPaths = Me._savedPaths.TrimEnd("|"c)
            Me._settingsKey.SetValue(StringTable.GetString(-151330736), Me._savedPaths)
        End If

        ' Closed last, after the optional write, ending the key's use that began in LoadSettings.
        Me._settingsKey.Close()
    End Sub

#End Region

#Region " Window Messages "

    ''' <summary>
    ''' Reacts to desktop composition changes and to devices being added or removed.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' MyBase.WndProc is called after both cases, so default processing still runs for every
        ' message.
        Select Case m.Msg
            Case &H31E
                ' Desktop composition changed.
                If DwmFrame.IsCompositionEnabled() Then
                    ' The glass margins match the toolstrip heights, so the frame extends behind
                    ' both strips, and the custom renderer draws them over it.
                    DwmFrame.ExtendFrame(Me.Handle, New DwmFrame.GlassMargins(0, Me.UpperToolStrip.Height, 0, Me.LowerToolStrip.Height))
                    Me.UpperToolStrip.Renderer = New CustomToolStripRenderer
                    Me.LowerToolStrip.Renderer = New CustomToolStripRenderer
                Else
                    Me.UpperToolStrip.RenderMode = ToolStripRenderMode.System
                    Me.LowerToolStrip.RenderMode = ToolStripRenderMode.System
                End If
            Case &H219
                ' A device was added or removed.
                Select Case m.WParam.ToInt32
                    ' Both device arrival and removal-complete events rescan the drives, which
                    ' picks up or releases the device.
                    Case &H8000
                        Call Me.ScanDrives()
                    Case &H8004
                        Call Me.ScanDrives()
                End Select
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub DragWindowOnMouseDown(sender As Object, e As MouseEventArgs)
        ' Assigning a Renderer sets RenderMode to Custom, so this works only while glass is on;
        ' And evaluates both conditions.
        If Me.UpperToolStrip.RenderMode = ToolStripRenderMode.Custom And e.Button = MouseButtons.Left Then
            ' A non-client left-button-down on the caption (WM_NCLBUTTONDOWN with HTCAPTION) makes
            ' Windows move the window, as if its title bar were dragged.
            Me.DefWndProc(Message.Create(Me.Handle, &HA1, New IntPtr(&H2), IntPtr.Zero))
        End If
    End Sub

#End Region

End Class
