<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the main window as the program does, with My Videos, My Music and My Pictures in a
''' temporary folder, the tests' home (test.runsettings) and no device attached, and removes what
''' the run made.
''' </summary>
Public MustInherit Class FormFixture
    Implements IDisposable

    Protected ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly Packages As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Packages")
    Protected Form As MainForm

    Private Shared ReadOnly UiWork As New Concurrent.BlockingCollection(Of Action)
    Private Shared ReadOnly UiThread As Threading.Thread = StartUiThread()

    Protected Sub New()
        For Each name As String In {"VIDEOS", "MUSIC", "PICTURES"}
            Environment.SetEnvironmentVariable("XDG_" & name & "_DIR", Path.Combine(Root, name))
        Next
        Device("detach")
        File.Delete("Settings.xml")
        OnUi(Sub()
                 Form = New MainForm()
                 Form.Show()
                 Application.DoEvents()
             End Sub)
    End Sub

    ''' <summary>
    ''' Windows belong to the thread that made them, and xunit may move a test between threads, so
    ''' every window of every test lives on this one thread, with the context Application.Run sets.
    ''' </summary>
    Private Shared Function StartUiThread() As Threading.Thread
        Dim thread As New Threading.Thread(Sub()
                                               Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                               For Each work As Action In UiWork.GetConsumingEnumerable()
                                                   work()
                                               Next
                                           End Sub) With {.IsBackground = True}
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        Return thread
    End Function

    ''' <summary>Runs the steps on the window's thread and passes on what they throw.</summary>
    Protected Shared Sub OnUi(ByVal steps As Action)
        Dim failure As Exception = Nothing
        Using done As New Threading.ManualResetEventSlim()
            UiWork.Add(Sub()
                           Try
                               steps()
                           Catch ex As Exception
                               failure = ex
                           End Try
                           done.Set()
                       End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Protected Shared Sub Device(ByVal action As String)
        Dim folder As String = Path.GetDirectoryName(GetType(FormFixture).Assembly.Location)
        Do Until Directory.Exists(Path.Combine(folder, "stubs"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        Loop
        Process.Start("bash", Path.Combine(folder, "stubs", "device", action)).WaitForExit()
    End Sub

    ''' <summary>Lets the window run until the condition holds (the transfers are copied).</summary>
    Protected Shared Sub RunUntil(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do Until condition() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(condition())
    End Sub

    Protected Shared Function MakeFile(ByVal folder As String, ByVal name As String) As String
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, name), name)
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>Picks the files in the dialog and confirms it, as a user does.</summary>
    Protected Shared Sub Choose(ByVal dialog As OpenFileDialog, ByVal ParamArray files() As String)
        GetType(FileDialog).GetField("fileNames", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(dialog, files)
        Raise(dialog, "OnFileOk", New ComponentModel.CancelEventArgs())
    End Sub

    ''' <summary>Raises a control's event through its protected On... method, as input does.</summary>
    Protected Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ''' <summary>Opens the menu on the list and clicks the item; False when the menu did not open.</summary>
    Protected Shared Function ClickMenu(ByVal list As ListView, ByVal item As ToolStripMenuItem) As Boolean
        Dim menu As ContextMenuStrip = CType(item.Owner, ContextMenuStrip)
        Dim rightClick As Message = Message.Create(list.Handle, &H7B, list.Handle, IntPtr.Zero)
        list.GetType().GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {rightClick})
        Dim opened As Boolean = menu.Visible
        If opened Then item.PerformClick()
        menu.Close()
        Return opened
    End Function

    Protected Shared Sub SelectAll(ByVal list As ListView)
        Dim onScreen As IntPtr = list.Handle ' a list selects only once its window exists
        For Each item As ListViewItem In list.Items
            item.Selected = True
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OnUi(Sub()
                 Form.Close()
                 Form.Dispose()
             End Sub)
        Device("detach")
        Directory.Delete(Root, True)
        File.Delete("Settings.xml")
        Directory.Delete(Packages, True)
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Program")
    End Sub

End Class
