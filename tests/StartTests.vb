''' <summary>
''' Checks the state right after load: the three media folders and package folder exist,
''' Settings.xml contains a Settings element, and device media controls start disabled.
''' </summary>
Public Class StartTests
    Inherits FormFixture

    <Fact>
    Public Sub LoadSetsUpTheFoldersAndTheSettingsFile()
        OnUi(Sub()
                 For Each name As String In {"VIDEOS", "MUSIC", "PICTURES"}
                     Assert.True(Directory.Exists(Path.Combine(Root, name)))
                 Next
                 Assert.True(Directory.Exists(Packages))
                 Assert.Contains("<Settings>", File.ReadAllText("Settings.xml"))
                 Assert.False(Form.DeviceMediaGroupBox.Enabled)
             End Sub)
    End Sub

End Class
