''' <summary>
''' Tests the package tab: importing, listing zip packages with title, description and icon, the
''' context menu, deleting, and drag and drop between the computer list and the device list under
''' /PACKAGE. MakePackage builds real zips with Ionic.Zip holding an info.txt and an optional icon
''' entry for the form to read. Actions run on the UI thread, and RunUntil waits wherever copying
''' finishes in the background.
''' </summary>
Public Class PackageTests
    Inherits FormFixture

    ''' <summary>Makes a zip package; with an icon, a red PNG entry named by the info's Icon line.</summary>
    Private Function MakePackage(ByVal folder As String, ByVal name As String, ByVal info As String, ByVal withIcon As Boolean) As String
        ' ZipFile.Save needs the target directory to exist already.
        Directory.CreateDirectory(folder)
        Using zip As New Ionic.Zip.ZipFile()
            If withIcon Then
                ' A 16x16 bitmap cleared to solid red, so any pixel of it, such as the centre one
                ' IconColor reads, is red.
                Using icon As New Drawing.Bitmap(16, 16), png As New MemoryStream()
                    Drawing.Graphics.FromImage(icon).Clear(Drawing.Color.Red)
                    icon.Save(png, Drawing.Imaging.ImageFormat.Png)
                    ' The entry name is fixed at pics/icon.png, so callers' Icon lines point at
                    ' this path.
                    zip.AddEntry("pics/icon.png", png.ToArray())
                End Using
            End If
            ' Nothing leaves the zip without info.txt, giving a package with no metadata.
            If info IsNot Nothing Then zip.AddEntry("info.txt", info)
            zip.Save(Path.Combine(folder, name))
        End Using
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>
    ''' Finds the item's image in the form's small image list and returns the ARGB value at (8, 8),
    ''' the centre of the 16x16 test icon.
    ''' </summary>
    Private Function IconColor(ByVal item As ListViewItem) As Integer
        Return CType(Form.SmallImages.Images(item.ImageIndex), Drawing.Bitmap).GetPixel(8, 8).ToArgb()
    End Function

    <Fact>
    Public Sub ImportCopiesEveryChosenFile()
        OnUi(Sub()
                 Dim source As String = Path.Combine(Root, "in")
                 ' The list waits for one entry while notes.txt still lands in Packages, so import
                 ' copies every chosen file whatever its type.
                 Choose(Form.PackageImportDialog, MakePackage(source, "p.zip", "Title=P", False), MakeFile(source, "notes.txt"))
                 Assert.Equal("Importing packages...", Form.StatusLabel.Text)
                 RunUntil(Function() Form.LocalPackageListView.Items.Count = 1 AndAlso Form.StatusLabel.Text = "Ready")
                 Assert.True(File.Exists(Path.Combine(Packages, "notes.txt")))
             End Sub)
    End Sub

    <Fact>
    Public Sub ListsShowInfoAndIcons()
        OnUi(Sub()
                 Device("attach")
                 MakePackage(Packages, "a.zip", "Title=Alpha" & vbLf & "Description=First one" & vbLf & "Icon=pics/icon.png", True)
                 MakePackage(Packages, "b.zip", "Title=Beta" & vbLf & "Description=No icon", False)
                 ' c.zip has no info.txt; d.zip goes to the device folder instead.
                 MakePackage(Packages, "c.zip", Nothing, False)
                 MakePackage("/PACKAGE", "d.zip", "Title=Delta", False)
                 Form.RefreshButton.PerformClick()
                 ' Ordered by the third column so the row order is fixed; the empty third title
                 ' shows a package without info.txt still gets a row.
                 Dim items = Form.LocalPackageListView.Items.Cast(Of ListViewItem).OrderBy(Function(i) i.SubItems(2).Text).ToList()
                 Assert.Equal({"Alpha", "Beta", ""}, items.Select(Function(i) i.Text))
                 ' Only the first two carry a description; c.zip is left out.
                 Assert.Equal({"First one", "No icon"}, items.Take(2).Select(Function(i) i.SubItems(1).Text))
                 Assert.Equal(Drawing.Color.Red.ToArgb(), IconColor(items(0)))
                 ' b.zip has no icon entry, so its image must differ from the red one.
                 Assert.NotEqual(Drawing.Color.Red.ToArgb(), IconColor(items(1)))
                 Assert.Equal("Delta", Form.DevicePackageListView.Items(0).Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub MenuFitsTheListAndCopiesToTheOtherSide()
        OnUi(Sub()
                 Device("attach")
                 MakePackage(Packages, "a.zip", "Title=Alpha", False)
                 MakePackage("/PACKAGE", "d.zip", "Title=Delta", False)
                 Form.RefreshButton.PerformClick()
                 ' Expected false with nothing selected yet.
                 Assert.False(ClickMenu(Form.LocalPackageListView, Form.CopyPackagesToDeviceMenuItem))

                 SelectAll(Form.LocalPackageListView)
                 Assert.True(ClickMenu(Form.LocalPackageListView, Form.CopyPackagesToDeviceMenuItem))
                 ' From the computer list only copy-to-device is offered; opening the device
                 ' list's menu flips both flags below.
                 Assert.True(Form.CopyPackagesToDeviceMenuItem.Available)
                 Assert.False(Form.CopyPackagesToLocalMenuItem.Available)
                 SelectAll(Form.DevicePackageListView)
                 Assert.True(ClickMenu(Form.DevicePackageListView, Form.CopyPackagesToLocalMenuItem))
                 Assert.False(Form.CopyPackagesToDeviceMenuItem.Available)
                 Assert.True(Form.CopyPackagesToLocalMenuItem.Available)
                 ' Both copies run in the background, so the test waits for each file to reach the
                 ' other side.
                 RunUntil(Function() File.Exists("/PACKAGE/a.zip") AndAlso File.Exists(Path.Combine(Packages, "d.zip")))
             End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesPackagesFromDiskAndList()
        OnUi(Sub()
                 Device("attach")
                 Dim local As String = MakePackage(Packages, "a.zip", "Title=Alpha", False)
                 Dim remote As String = MakePackage("/PACKAGE", "d.zip", "Title=Delta", False)
                 Form.RefreshButton.PerformClick()
                 SelectAll(Form.LocalPackageListView)
                 Assert.True(ClickMenu(Form.LocalPackageListView, Form.DeletePackagesMenuItem))
                 Assert.False(File.Exists(local))
                 Assert.Empty(Form.LocalPackageListView.Items)

                 SelectAll(Form.DevicePackageListView)
                 ' The Delete key removes device packages too, file and row alike.
                 Raise(Form.DevicePackageListView, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                 Assert.False(File.Exists(remote))
                 Assert.Empty(Form.DevicePackageListView.Items)
             End Sub)
    End Sub

    <Fact>
    Public Sub DropsCopyToTheOtherSideAndRefuseTheirOwnKind()
        OnUi(Sub()
                 Device("attach")
                 ' Made in Root rather than Packages, so the dragged path is copied straight from
                 ' there.
                 Dim local As String = MakePackage(Root, "a.zip", "Title=Alpha", False)
                 Form.RefreshButton.PerformClick()
                 ' Allowed effect Copy, current effect None; the drag-enter handler must set Copy
                 ' itself.
                 Dim drop As New DragEventArgs(New DataObject("LocalPackages", New List(Of String) From {local}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                 Raise(Form.DevicePackageListView, "OnDragEnter", drop)
                 Assert.Equal(DragDropEffects.Copy, drop.Effect)
                 Raise(Form.DevicePackageListView, "OnDragDrop", drop)
                 RunUntil(Function() Form.DevicePackageListView.Items.Count = 1)

                 ' Refused: an empty drag of the list's own kind and a FileDrop of the same zip;
                 ' each starts at Copy, so None shows the handler cleared it.
                 For Each data As DataObject In {New DataObject("DevicePackages", New List(Of String)), New DataObject(DataFormats.FileDrop, {local})}
                     Dim refused As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                     Raise(Form.DevicePackageListView, "OnDragEnter", refused)
                     Assert.Equal(DragDropEffects.None, refused.Effect)
                 Next
             End Sub)
    End Sub

End Class
