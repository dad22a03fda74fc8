' Downloads one URL into a cache folder under My Documents, shows its progress and closes when the
' transfer ends. The constructor stores the URL, and Load builds the target path, deletes any old
' copy, colours the form from settings and starts the asynchronous download. WebClient events then
' update the label and bar, retry after errors, and remove the URL from the pending jobs only
' after a successful finish. A timer reapplies the colours, so changes to the settings show while
' the form is open.
Imports System.ComponentModel
Imports System.Net

Public Class frmDownload
    Public urlLocation As String
    Public fileLocation As String
    Public WithEvents webC As New WebClient
    Public updateScheme As String = "[PERC]% | [CURRENT] KB downloaded out of [TOTAL] KB."
    Private cachePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\Playtroy\Cache\"
    ''' <summary>
    ''' Counts failed attempts and is never reset, so a download gets at most four tries in total.
    ''' </summary>
    Private retries As Integer
    Public Sub New(ByVal url As String)

        urlLocation = url
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Subtracts only when the value is strictly larger, so the result stays positive: 200 minus 10
    ''' gives 190, while 8 or 10 comes back unchanged.
    ''' </summary>
    Private Function GerekiyorsaAzalt(ByVal defaultint As Integer, ByVal azaltma As Integer)
        If defaultint > azaltma Then
            Return defaultint - azaltma
        Else
            Return defaultint
        End If
    End Function
    ''' <summary>
    ''' Adds only if the limit is not passed: 250 plus 10 exceeds 255, so 250 is returned unchanged.
    ''' </summary>
    Private Function GerekiyorsaArttır(ByVal defaultint As Integer, ByVal arttırma As Integer, ByVal sınır As Integer)
        If defaultint + arttırma > sınır Then
            Return defaultint
        Else
            Return defaultint + arttırma
        End If
    End Function
    ''' <summary>
    ''' GetBrightness returns a value from 0 to 1, so this scales it to 0–255 for the 129 threshold.
    ''' </summary>
    Function Brightness(ByVal c As Color)
        Return (c.GetBrightness * 255)
    End Function

    Private Sub frmDownload_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The name comes from the last URL segment, so two URLs with the same file name share one
        ' cache file.
        fileLocation = cachePath + IO.Path.GetFileName(urlLocation)
        Label2.Text = Label2.Text.Replace("[FN]", IO.Path.GetFileName(urlLocation))
        IO.Directory.CreateDirectory(cachePath)
        If IO.File.Exists(fileLocation) Then
            IO.File.Delete(fileLocation)
        End If

        Me.BackColor = My.Settings.BackColor
        ' Light backgrounds get a panel 10 darker per channel and black text, and dark backgrounds
        ' get a panel 10 lighter and white text.
        If Brightness(My.Settings.BackColor) > 129 Then
            Panel1.BackColor = Color.FromArgb(255, GerekiyorsaAzalt(My.Settings.BackColor.R, 10), GerekiyorsaAzalt(My.Settings.BackColor.G, 10), GerekiyorsaAzalt(My.Settings.BackColor.B, 10))
            Me.ForeColor = Color.Black
        Else
            Panel1.BackColor = Color.FromArgb(255, GerekiyorsaArttır(My.Settings.BackColor.R, 10, 255), GerekiyorsaArttır(My.Settings.BackColor.G, 10, 255), GerekiyorsaArttır(My.Settings.BackColor.B, 10, 255))
            Me.ForeColor = Color.White
        End If

        PictureBox1.BackColor = My.Settings.Style

        ' Needs fileLocation, which is set at the top of this handler.
        webC.DownloadFileAsync(New Uri(urlLocation), fileLocation)
    End Sub

    Private Sub webC_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs) Handles webC.DownloadProgressChanged
        ' Integer division gives whole KB: 1,536,000 bytes shows as 1500.
        Label1.Text = updateScheme.Replace("[PERC]", e.ProgressPercentage).Replace("[CURRENT]", (e.BytesReceived() \ 1024)).Replace("[TOTAL]", (e.TotalBytesToReceive() \ 1024))
        ' Three pixels per percent, so the bar is 300 pixels wide at 100%.
        PictureBox1.Size = New Size(e.ProgressPercentage * 3, PictureBox1.Size.Height)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Me.BackColor = My.Settings.BackColor
        If Brightness(My.Settings.BackColor) > 129 Then
            Panel1.BackColor = Color.FromArgb(255, GerekiyorsaAzalt(My.Settings.BackColor.R, 10), GerekiyorsaAzalt(My.Settings.BackColor.G, 10), GerekiyorsaAzalt(My.Settings.BackColor.B, 10))
            Me.ForeColor = Color.Black
        Else
            Panel1.BackColor = Color.FromArgb(255, GerekiyorsaArttır(My.Settings.BackColor.R, 10, 255), GerekiyorsaArttır(My.Settings.BackColor.G, 10, 255), GerekiyorsaArttır(My.Settings.BackColor.B, 10, 255))
            Me.ForeColor = Color.White
        End If
        PictureBox1.BackColor = My.Settings.Style
    End Sub

    Private Sub frmDownload_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancelling raises DownloadFileCompleted with Cancelled set.
        webC.CancelAsync()
    End Sub

    Private Sub webC_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles webC.DownloadFileCompleted
        If e.Cancelled = False Then
            If e.Error Is Nothing Then

                ' This is the only path that clears the pending job.
                My.Settings.pendingDownloadjobs.Remove(urlLocation)
                webC.Dispose()
                Me.Close()
            Else
                ' Got an error: try again up to three times, then close and leave the URL pending.
                retries += 1
                If retries <= 3 Then
                    ' Retries reuse the same client and the same target path.
                    webC.DownloadFileAsync(New Uri(urlLocation), fileLocation)
                Else
                    webC.Dispose()
                    Me.Close()
                End If

            End If
        Else
            webC.Dispose()
            Me.Close()

        End If
    End Sub
End Class
