''' <summary>
''' A panel of the info area; each one holds the controls of one tab.
''' </summary>
Friend Class HostedPanel
    Inherits Panel
End Class
