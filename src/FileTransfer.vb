''' <summary>
''' One queued copy of a file.
''' </summary>
Friend Class FileTransfer

    ''' <summary>
    ''' Set once by the constructor and never changed afterwards.
    ''' </summary>
    Friend ReadOnly Source As String
    Friend ReadOnly Destination As String
    Friend ReadOnly Overwrite As Boolean

    Friend Sub New(ByVal source As String, ByVal destination As String, ByVal overwrite As Boolean)
        Me.Source = source
        Me.Destination = destination
        Me.Overwrite = overwrite
    End Sub

    ''' <summary>
    ''' When Overwrite is False and Destination already exists, File.Copy throws, and the exception
    ''' reaches the caller.
    ''' </summary>
    Friend Sub Copy()
        IO.File.Copy(Source, Destination, Overwrite)
    End Sub

End Class
