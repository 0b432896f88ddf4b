' Imports a list of files from a server the user addresses by IP and port, downloading them one at
' a time with background transfers and filing each into isolated storage under TTS/<first
' character of its name>. Clicking Download sets an "IsDownLoading" setting to "Yes" and fetches a
' listing whose non-blank lines fill the urls queue. Each file is queued into shared/transfers.
' When its transfer completes with status 200 or 206, the file is moved into place and the next
' URL is queued, so files arrive strictly in list order. After the last file the setting goes back
' to "No". The callbacks share urls, j and transferRequests.
Imports System.IO.IsolatedStorage
Imports Microsoft.Phone.BackgroundTransfer
Imports System.IO
Imports System.Windows
Imports Microsoft.Phone.Controls
Imports System.Net

Partial Public Class ImportsPage
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' Download URLs in listing order, read by index; cleared on each Download click.
    ''' </summary>
    Dim urls As New List(Of String)
    ''' <summary>
    ''' Snapshot of the service's request collection, taken after each enqueue; its requests are
    ''' disposed before the next file is queued.
    ''' </summary>
    Dim transferRequests As IEnumerable(Of BackgroundTransferRequest)
    ''' <summary>
    ''' Number of URLs in the last listing; the import ends when j reaches it.
    ''' </summary>
    Dim TotalNumberofFiles As Integer
    Dim j As Integer
    ''' <summary>
    ''' First character of the current file name, used as a folder under TTS; for example,
    ''' "apple.wav" ends up at TTS/a/apple.wav.
    ''' </summary>
    Dim SubDir As Char

    Public Sub New()
        InitializeComponent()

        ' Background transfers download into /shared/transfers, so the folder is emptied and
        ' recreated each time the page is constructed.
        Using myIsolatedStorage As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
            If (myIsolatedStorage.DirectoryExists("/shared/transfers")) Then
                For Each leftover In myIsolatedStorage.GetFileNames("shared/transfers/*")
                    myIsolatedStorage.DeleteFile("shared/transfers/" + leftover)
                Next
                myIsolatedStorage.DeleteDirectory("/shared/transfers")
                myIsolatedStorage.CreateDirectory("/shared/transfers")
            Else
                myIsolatedStorage.CreateDirectory("/shared/transfers")
            End If
        End Using

        LoadHelpFile()

    End Sub

    ''' <summary>
    ''' The setting is saved as "Yes" before the listing is requested, and only ProcessTransfer sets
    ''' it back to "No", after the last file.
    ''' </summary>
    Private Sub Download_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Download.Click

        Dim settings As IsolatedStorageSettings = IsolatedStorageSettings.ApplicationSettings
        If Not settings.Contains("IsDownLoading") Then
            settings.Add("IsDownLoading", "Yes")
            settings.Save()
        Else

            settings("IsDownLoading") = "Yes"
            settings.Save()
        End If


        urls.Clear()
        j = 0

        MessageBox.Show("注意：一旦开始导入将不能中途取消。你可以离开当前页面但是不能关闭本程序。导入条目太多时请耐心等待。")
        Dim lstAddress As String = TextBox1.Text + ":" + TextBox2.Text + "/~files.lst?recursive"
        Dim wc As New WebClient()
        AddHandler wc.OpenReadCompleted, AddressOf wc_OpenReadCompleted
        wc.OpenReadAsync(New Uri(lstAddress))

    End Sub

    ''' <summary>
    ''' On error a message is shown and urls stays empty, so nothing is queued.
    ''' </summary>
    Private Sub wc_OpenReadCompleted(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs)
        If e.Error IsNot Nothing Then
            MessageBox.Show("请查看IP及端口设置是否正确。")
            Return
        End If

        Using reader As Stream = e.Result
            Using sr As New StreamReader(reader)
                ' Every line but a blank one is taken as one URL.
                Do While sr.Peek() >= 0 ' this processes the entire text file
                    Dim newLine As String = sr.ReadLine()
                    If newLine <> "" Then
                        urls.Add(newLine)
                    End If
                Loop
            End Using
        End Using

        TotalNumberofFiles = urls.Count
        TextBlock6.Text = TotalNumberofFiles
        ' j was reset to 0 in Download_Click, so the chain starts with the first URL.
        If TotalNumberofFiles > 0 Then
            DownloadThisFile(j)
        Else
            MessageBox.Show("HFS服务器上好像没有任何文件，请查看。")
        End If
    End Sub

    ''' <summary>
    ''' Enqueues the URL at the given index, then attaches the status handler to every request the
    ''' service now holds and processes each at once, since a request may already have finished.
    ''' </summary>
    Private Sub DownloadThisFile(ByVal j As Integer)
        If Not (transferRequests Is Nothing) Then
            For Each request In transferRequests
                request.Dispose()
            Next
        End If

        RequestThisFile(j)
        transferRequests = BackgroundTransferService.Requests
        For Each transfer In transferRequests
            AddHandler transfer.TransferStatusChanged, AddressOf transfer_TransferStatusChanged
            ProcessTransfer(transfer)
        Next
    End Sub

    ''' <summary>
    ''' The file name is the text after the last "/"; for example, ".../b/bat.wav" gives "bat.wav",
    ''' saved to shared/transfers/bat.wav. The name is also kept in Tag for ProcessTransfer.
    ''' </summary>
    Private Sub RequestThisFile(ByVal i As Integer)
        Dim downloadUri = New Uri(urls(i), UriKind.RelativeOrAbsolute)
        Dim transferRequest = New BackgroundTransferRequest(downloadUri)
        transferRequest.Method = "GET"
        Dim FileName As String
        FileName = urls(i).Substring(urls(i).LastIndexOf("/") + 1)
        Dim downloadLoc = New Uri("shared/transfers/" + FileName, UriKind.RelativeOrAbsolute)
        transferRequest.DownloadLocation = downloadLoc
        transferRequest.Tag = FileName
        Try
            ' If the service refuses the request, a message is shown and nothing further is queued
            ' here.
            BackgroundTransferService.Add(transferRequest)
        Catch ex As InvalidOperationException
            MessageBox.Show("1. 无法添加下载请求。请查看IP及端口设置是否正确。 ")
        End Try

    End Sub

    Private Sub transfer_TransferStatusChanged(ByVal sender As Object, ByVal e As BackgroundTransferEventArgs)
        ProcessTransfer(e.Request)
    End Sub

    ''' <summary>
    ''' Only Completed does any work; the other listed states do nothing and wait for the next
    ''' status change. A completed transfer with any other status code is removed and its error is
    ''' shown, and j does not advance, so the chain stops.
    ''' </summary>
    Private Sub ProcessTransfer(ByVal transfer As BackgroundTransferRequest)

        Select Case transfer.TransferStatus
            Case TransferStatus.Completed
                If transfer.StatusCode <> 200 AndAlso transfer.StatusCode <> 206 Then

                    RemoveTransferRequest(transfer.RequestId)
                    If transfer.TransferError IsNot Nothing Then
                        MessageBox.Show("3." + transfer.TransferError.ToString())
                    End If
                Else
                    RemoveTransferRequest(transfer.RequestId)

                    Dim FileName As String = transfer.Tag
                    SubDir = FileName(0)

                    Using myIsolatedStorage As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
                        If (myIsolatedStorage.DirectoryExists("/TTS/" + SubDir) = False) Then
                            myIsolatedStorage.CreateDirectory("/TTS/" + SubDir)
                        End If
                        ' A file imported before is replaced.
                        If myIsolatedStorage.FileExists("TTS/" + SubDir + "/" + FileName) Then
                            myIsolatedStorage.DeleteFile("TTS/" + SubDir + "/" + FileName)
                        End If
                        ' The download location holds the relative path set in RequestThisFile, so
                        ' it serves directly as an isolated storage path.
                        myIsolatedStorage.MoveFile(transfer.DownloadLocation.OriginalString, "TTS/" + SubDir + "/" + FileName)
                    End Using

                    ' With 3 URLs, j becomes 3 after the third move, which equals
                    ' TotalNumberofFiles, so the setting is reset instead of queueing more.
                    j = j + 1
                    FileCountTextBlock.Text = j
                    If j < TotalNumberofFiles Then
                        DownloadThisFile(j)
                    Else

                        Dim settings As IsolatedStorageSettings = IsolatedStorageSettings.ApplicationSettings
                        settings("IsDownLoading") = "No"
                        settings.Save()

                    End If

                End If
            Case TransferStatus.Paused
            Case TransferStatus.Transferring
            Case TransferStatus.Waiting
            Case TransferStatus.WaitingForExternalPower
            Case TransferStatus.WaitingForExternalPowerDueToBatterySaverMode
            Case TransferStatus.WaitingForNonVoiceBlockingNetwork
            Case TransferStatus.WaitingForWiFi
        End Select

    End Sub

    ''' <summary>
    ''' Any exception from Remove is ignored, so a request that cannot be removed does not stop the
    ''' import.
    ''' </summary>
    Private Sub RemoveTransferRequest(ByVal transferID As String)
        Dim transferToRemove = BackgroundTransferService.Find(transferID)
        Try
            BackgroundTransferService.Remove(transferToRemove)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Appends setup instructions to TextBlock4 when the page is constructed.
    ''' </summary>
    Private Sub LoadHelpFile()
        TextBlock4.Text += "1. 在电脑上下载HFS: http://www.rejetto.com/hfs/?f=dl " + vbCrLf _
            + "2.运新HFS, 把含有语音文件的文件夹拖到HFS的左栏。在弹出的窗口选择红色的 <real folder> " + vbCrLf _
            + "3. 使用USB线缆连接手机和电脑，确认手机成功连接到Zune软件。在上面的地址栏输入HFS的IP和端口号，然后点击<开始导入>。" + vbCrLf _
            + "4. 建议先从小文件夹，比如说 <x,y,z>开始。 导入较多文件时请保持耐心。" + vbCrLf _
            + "5. 在导入新文件之前，请将已经导入的文件夹从HFS删除，否则将会重复导入，浪费时间。"

    End Sub

End Class
