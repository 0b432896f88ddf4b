' Stands in for the Windows Phone platform: Microsoft.Phone's pages, frame, application bar and
' background transfers. A transfer really downloads its URI over HTTP into the isolated store.
Imports System.IO.IsolatedStorage
Imports System.Net.Http
Imports System.Windows
Imports System.Windows.Navigation
Imports Microsoft.Phone.Shell

Namespace Microsoft.Phone.Controls

    Public Class PhoneApplicationPage
        Inherits FrameworkElement
        Public Property NavigationService As NavigationService
        Public Property ApplicationBar As ApplicationBar
    End Class

    Public Class PhoneApplicationFrame
        Inherits FrameworkElement
        Public ReadOnly Property NavigationService As New NavigationService
    End Class

End Namespace

Namespace Microsoft.Phone.Shell

    Public Class ApplicationBar
        Public ReadOnly Property Buttons As IList = New List(Of ApplicationBarMenuItem)
        Public ReadOnly Property MenuItems As IList = New List(Of ApplicationBarMenuItem)
    End Class

    Public Class ApplicationBarMenuItem
        Public Property Text As String
        Public Event Click As EventHandler

        Public Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ApplicationBarIconButton
        Inherits ApplicationBarMenuItem
    End Class

End Namespace

Namespace Microsoft.Phone.BackgroundTransfer

    Public Enum TransferStatus
        Waiting
        Transferring
        Paused
        WaitingForWiFi
        WaitingForExternalPower
        WaitingForExternalPowerDueToBatterySaverMode
        WaitingForNonVoiceBlockingNetwork
        Completed
    End Enum

    Public Class BackgroundTransferEventArgs
        Inherits EventArgs
        Public Property Request As BackgroundTransferRequest
    End Class

    Public Class BackgroundTransferRequest
        Implements IDisposable
        Public ReadOnly Property RequestUri As Uri
        Public ReadOnly Property RequestId As String = Guid.NewGuid().ToString()
        Public Property Method As String
        Public Property DownloadLocation As Uri
        Public Property Tag As String
        Public Property TransferStatus As TransferStatus
        Public Property StatusCode As Integer
        Public Property TransferError As Exception
        Public Event TransferStatusChanged As EventHandler(Of BackgroundTransferEventArgs)

        Public Sub New(requestUri As Uri)
            Me.RequestUri = requestUri
        End Sub

        ' Started on the UI thread, so the outcome is reported there too.
        Friend Async Sub Start()
            Try
                Using client As New HttpClient, response = Await client.SendAsync(New HttpRequestMessage(New HttpMethod(Method), RequestUri))
                    StatusCode = response.StatusCode
                    response.EnsureSuccessStatusCode()
                    Using store = IsolatedStorageFile.GetUserStoreForApplication(), file = store.CreateFile(DownloadLocation.OriginalString)
                        Await response.Content.CopyToAsync(file)
                    End Using
                End Using
            Catch ex As Exception
                TransferError = ex
            End Try
            ' Only one status change is raised, straight to Completed, even after an error; on the
            ' phone a transfer first passes through statuses such as Waiting and Transferring.
            TransferStatus = TransferStatus.Completed
            RaiseEvent TransferStatusChanged(Me, New BackgroundTransferEventArgs With {.Request = Me})
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class BackgroundTransferService
        Private Shared ReadOnly queue As New List(Of BackgroundTransferRequest)

        Public Shared ReadOnly Property Requests As IEnumerable(Of BackgroundTransferRequest)
            Get
                Return queue.ToArray()
            End Get
        End Property

        Public Shared Sub Add(request As BackgroundTransferRequest)
            ' The download starts at once with no checks on the request, while the phone's Add
            ' rejects, among others, a DownloadLocation outside /shared/transfers.
            queue.Add(request)
            request.Start()
        End Sub

        Public Shared Function Find(requestId As String) As BackgroundTransferRequest
            Return queue.Find(Function(request) request.RequestId = requestId)
        End Function

        Public Shared Sub Remove(request As BackgroundTransferRequest)
            queue.Remove(request)
        End Sub
    End Class

End Namespace
