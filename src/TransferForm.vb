''' <summary>
''' Copies the queued transfers in order on a background worker and shows which file it copies.
''' Transfers may be queued from any thread. When the queue has run empty it raises
''' QueueEmptied, so the lists can be refreshed. A failed copy is listed and the rest go on.
''' </summary>
Friend Class TransferForm
    Inherits Form

    Friend ReadOnly TransferQueue As New Concurrent.ConcurrentQueue(Of FileTransfer)
    Friend Event QueueEmptied As EventHandler

    Private WithEvents CopyWorker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
    Private WithEvents QueueTimer As New Timer With {.Interval = 100, .Enabled = True}
    Private ReadOnly FileLabel As New Label With {.Dock = DockStyle.Top}
    Private ReadOnly FailureList As New ListBox With {.Dock = DockStyle.Fill}

    Friend Sub New()
        Me.Text = StringTable.GetString(-151340021)
        Me.ShowInTaskbar = False
        Me.Controls.Add(FailureList)
        Me.Controls.Add(FileLabel)
    End Sub

    Private Sub StartCopying(ByVal sender As Object, ByVal e As EventArgs) Handles QueueTimer.Tick
        If Not CopyWorker.IsBusy AndAlso Not TransferQueue.IsEmpty Then
            Me.Show()
            CopyWorker.RunWorkerAsync()
        End If
    End Sub

    Private Sub CopyQueued(ByVal sender As Object, ByVal e As ComponentModel.DoWorkEventArgs) Handles CopyWorker.DoWork
        Dim transfer As FileTransfer = Nothing
        Do While TransferQueue.TryDequeue(transfer)
            CopyWorker.ReportProgress(0, String.Format(StringTable.GetString(-151340022), transfer.Source))
            Try
                transfer.Copy()
            Catch ex As Exception
                CopyWorker.ReportProgress(100, String.Format(StringTable.GetString(-151340023), transfer.Source, ex.Message))
            End Try
        Loop
    End Sub

    Private Sub ShowProgress(ByVal sender As Object, ByVal e As ComponentModel.ProgressChangedEventArgs) Handles CopyWorker.ProgressChanged
        If e.ProgressPercentage = 0 Then
            FileLabel.Text = CStr(e.UserState)
        Else
            FailureList.Items.Add(e.UserState)
        End If
    End Sub

    Private Sub FinishCopying(ByVal sender As Object, ByVal e As ComponentModel.RunWorkerCompletedEventArgs) Handles CopyWorker.RunWorkerCompleted
        FileLabel.Text = String.Empty
        If FailureList.Items.Count = 0 Then Me.Hide()
        RaiseEvent QueueEmptied(Me, EventArgs.Empty)
    End Sub

    Private Sub HideOnClose(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            FailureList.Items.Clear()
            Me.Hide()
        End If
    End Sub

End Class
