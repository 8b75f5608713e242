''' <summary>
''' The program's texts, looked up by key.
''' </summary>
Friend NotInheritable Class StringTable

    ''' <summary>
    ''' Maps integer ids to texts, from window captions to file extensions and wildcard patterns.
    ''' Several ids share one text, for example two map to "Packages" and two to "Locations", and
    ''' the dictionary allows that. A repeated key would instead make the From initializer's Add
    ''' throw when the class is first used, so every id must stay unique. Texts holding {0} or {1}
    ''' are passed to String.Format, so they must keep those placeholders.
    ''' </summary>
    Private Shared ReadOnly _strings As New Dictionary(Of Integer, String) From {
        {-151323937, "LocalizedResources"}, {-151323934, "DefaultSettings"},
        {-151324964, "Importing media files..."}, {-151325365, "Importing packages..."},
        {-151325140, "Ready"}, {-151323655, "Copying folder..."},
        {-151323759, "Continuous"}, {-151324950, "Marquee"}, {-151325135, "Done"},
        {-151324936, ".avi"}, {-151325181, ".mp4"}, {-151325162, ".mp3"}, {-151325159, ".jpg"},
        {-151325116, "*.avi"}, {-151325112, "*.mp4"}, {-151325092, "*.mp3"}, {-151325088, "*.jpg"},
        {-151325336, "*.zip"},
        {-151325024, "SelectedItems"}, {-151324996, "SourceControl"}, {-151324984, "Count"}, {-151336092, "Add"},
        {-151325068, "LocalVideo"}, {-151325062, "LocalMusic"}, {-151325303, "LocalPictures"},
        {-151325288, "DeviceVideo"}, {-151325271, "DeviceMusic"}, {-151325253, "DevicePictures"},
        {-151325668, "LocalPackages"}, {-151325652, "DevicePackages"},
        {-151325227, "Settings.xml"},
        {-151325209, "/Settings/Locations/Location"}, {-151325420, "/Settings/Devices/Device"},
        {-151325392, "Name"}, {-151325381, "Address"},
        {-151325316, "info.txt"},
        {-151325545, "Title="}, {-151325535, "^.*Title="},
        {-151325507, "Description="}, {-151325495, "^.*Description="},
        {-151325465, "Icon="}, {-151325455, "^.*Icon="},
        {-151325633, "DEVICE.ID"},
        {-151325624, "VIDEO"}, {-151325603, "MUSIC"}, {-151325598, "PICTURE"}, {-151325584, "DATA"}, {-151323763, "PACKAGE"},
        {-151336576, "Serial"},
        {-151323726, "Port opened"}, {-151323717, "Port closed"}, {-151323700, "Command sent"},
        {-151323691, "Reply received"}, {-151323682, "Port error"},
        {-151336886, "Network"}, {-151323673, "Connected"}, {-151323672, "Disconnected"},
        {-151323663, "Unknown status"},
        {-151323880, "A connection is still open. Close anyway?"}, {-151338087, "Program"},
        {-151327804, "|"}, {-151330736, "Locations"},
        {-151340000, "Software\Program"}, {-151340001, "Packages"},
        {-151340002, "Player"}, {-151340003, "Media"}, {-151340004, "Folders"}, {-151340005, "Packages"},
        {-151340006, "Locations"}, {-151340007, "Devices"},
        {-151340008, "Video"}, {-151340009, "Music"}, {-151340010, "Pictures"}, {-151340011, "Device"},
        {-151340012, "Import media..."}, {-151340013, "Import packages..."}, {-151340014, "Refresh"},
        {-151340015, "Play"}, {-151340016, "Copy to device"}, {-151340017, "Copy to computer"}, {-151340018, "Delete"},
        {-151340019, "Title"}, {-151340020, "Description"}, {-151340021, "Copying files"},
        {-151340022, "Copying {0}"}, {-151340023, "Failed: {0}: {1}"}
    }

    ''' <summary>
    ''' Reads the dictionary's indexer directly, so there is no fallback text: an id missing from
    ''' the table throws KeyNotFoundException. The field is filled once by its shared initializer
    ''' and never written afterwards. The background copy worker and the window can therefore both
    ''' call this.
    ''' </summary>
    Friend Shared Function GetString(ByVal id As Integer) As String
        Return _strings(id)
    End Function

End Class
