''' <summary>
''' Queues each command-line URL as a pending job, then shows a download window for it, one after
''' another.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        For Each url As String In args
            My.Settings.pendingDownloadjobs.Add(url)
            Application.Run(New frmDownload(url))
        Next
    End Sub
End Module
