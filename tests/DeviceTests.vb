''' <summary>
''' Drives MainForm through the window FormFixture opens, running each test's steps on the fixture's
''' window thread through OnUi. Messages reach the form's non-public WndProc directly by reflection,
''' and the fixture's Device script attaches or detaches the device, so each test decides what the
''' form sees. The tests cover the device controls, locations from the settings file and the
''' registry, the TCP link on close, the info panels per tab and the tool strips' render mode.
''' </summary>
Public Class DeviceTests
    Inherits FormFixture

    ''' <summary>
    ''' Reading Form.Handle makes sure the window exists. Invoking WndProc hands the message to the
    ''' form at once with lParam zero, instead of posting it. An exception inside arrives wrapped in
    ''' TargetInvocationException.
    ''' </summary>
    Private Sub Send(ByVal msg As Integer, ByVal wParam As Integer)
        Dim m As Message = Message.Create(Form.Handle, msg, New IntPtr(wParam), IntPtr.Zero)
        GetType(MainForm).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, {m})
    End Sub

    Private Function DeviceControlsEnabled() As Boolean()
        Return {Form.DeviceFolderGroup.Enabled, Form.DeviceMediaGroupBox.Enabled, Form.CopyMediaToDeviceMenuItem.Enabled, Form.DevicePackageGroup.Enabled, Form.CopyPackagesToDeviceMenuItem.Enabled}
    End Function

    <Fact>
    Public Sub DeviceIsFoundAndLetGo()
        OnUi(Sub()
                 Device("attach")
                 ' The folders must exist before the message is sent, so the form finds exactly
                 ' one video and the Maps folder, which becomes the tree's first node.
                 Directory.CreateDirectory("/DATA/Maps")
                 MakeFile("/VIDEO", "v.avi")
                 Send(&H219, &H8000)
                 Assert.All(DeviceControlsEnabled(), Sub(enabled) Assert.True(enabled))
                 Assert.Single(Form.DeviceVideoListView.Items)
                 Assert.Equal("Maps", Form.FolderTreeView.Nodes(0).Text)

                 ' Detaching sends no message here, so the refresh button alone has to disable the
                 ' controls and empty the lists.
                 Device("detach")
                 Form.RefreshButton.PerformClick()
                 Assert.All(DeviceControlsEnabled(), Sub(enabled) Assert.False(enabled))
                 Assert.Empty(Form.DeviceVideoListView.Items)
                 Assert.Empty(Form.FolderTreeView.Nodes)
             End Sub)
    End Sub

    <Fact>
    Public Sub SettingsFileFillsLocationsOnceAndDevices()
        OnUi(Sub()
                 File.WriteAllText("Settings.xml", "<Settings><Locations><Location>/a</Location><Location>/a</Location><Location>/b</Location></Locations>" &
                                   "<Devices><Device><Name>One</Name><Address>COM3</Address></Device></Devices></Settings>")
                 ' The fixture's form was made before this file existed, so only a new form reads
                 ' it. The repeated /a must appear once, and the address must land in the second
                 ' column.
                 Using second As New MainForm()
                     second.Show()
                     Assert.Equal({"/a", "/b"}, second.LocationComboBox.Items.Cast(Of String))
                     Assert.Equal("COM3", second.DevicesListView.Items(0).SubItems(1).Text)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub LocationsAreSavedOnCloseUnlessEmpty()
        OnUi(Sub()
                 Form.LocationComboBox.Items.AddRange({"/x", "/y"})
                 Form.Close()
                 Assert.True(Form.IsDisposed)
                 ' The first close must have saved /x and /y. The second form then closes with an
                 ' empty list, and the registry still holding "/x|/y" shows that an empty list is
                 ' not written.
                 Using second As New MainForm()
                     second.Show()
                     Assert.Equal({"/x", "/y"}, second.LocationComboBox.Items.Cast(Of String))
                     second.LocationComboBox.Items.Clear()
                     second.Close()
                 End Using
                 Assert.Equal("/x|/y", Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Program").GetValue("Locations"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ClosedWindowClosesAnOpenLink()
        OnUi(Sub()
                 Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                 listener.Start()
                 Dim client As Net.Sockets.TcpClient = CType(GetType(MainForm).GetField("_client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form), Net.Sockets.TcpClient)
                 client.Connect(CType(listener.LocalEndpoint, Net.IPEndPoint))
                 Using peer As Net.Sockets.Socket = listener.AcceptSocket()
                     Raise(Form, "OnFormClosed", New FormClosedEventArgs(CloseReason.UserClosing))
                     ' Receive returns 0 only once the form's client has shut its end; if the link
                     ' stayed open, the call would block.
                     Assert.Equal(0, peer.Receive(New Byte(0) {}))
                 End Using
                 listener.Stop()
             End Sub)
    End Sub

    <Fact>
    Public Sub InfoPanelShowsTheTabsOwnControls()
        OnUi(Sub()
                 Dim tabs As TabControl = CType(Form.LocalMediaTabControl.Parent.Parent, TabControl)
                 Dim panels As Control() = {Form.MediaInfoPanelA, Form.MediaInfoPanelB, Form.MediaInfoPanelC, Form.PackagesInfoPanel, Form.DevicesInfoPanel}
                 For Each shown As KeyValuePair(Of Integer, String) In {New KeyValuePair(Of Integer, String)(1, "11100"),
                                                                        New KeyValuePair(Of Integer, String)(3, "00010"),
                                                                        New KeyValuePair(Of Integer, String)(5, "00001"),
                                                                        New KeyValuePair(Of Integer, String)(2, "00000")}
                     ' Each pair is a tab index and the expected visibility of the five panels in
                     ' order. Index 1 gives "11100", the three media panels only. Only odd indexes
                     ' show InfoPanel, so index 2 hides everything.
                     tabs.SelectedIndex = shown.Key
                     Assert.Equal(shown.Key Mod 2 = 1, Form.InfoPanel.Visible)
                     Assert.Equal(shown.Value, String.Concat(panels.Select(Function(p) If(p.Visible, "1", "0"))))
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub WithoutCompositionTheStripsUseTheSystemLook()
        OnUi(Sub()
                 Send(&H31E, 0)
                 Assert.Equal(ToolStripRenderMode.System, Form.UpperToolStrip.RenderMode)
                 Assert.Equal(ToolStripRenderMode.System, Form.LowerToolStrip.RenderMode)
             End Sub)
    End Sub

End Class
