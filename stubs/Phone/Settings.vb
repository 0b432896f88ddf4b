' Stands in for the Windows Phone platform: the application's settings, kept as text in a file of its
' isolated store, so they outlive a restart.
Namespace System.IO.IsolatedStorage

    Public NotInheritable Class IsolatedStorageSettings
        Private Const FileName = "ApplicationSettings.txt"
        Private ReadOnly values As New Dictionary(Of String, Object)

        Public Shared ReadOnly Property ApplicationSettings As New IsolatedStorageSettings

        Private Sub New()
            Using store = IsolatedStorageFile.GetUserStoreForApplication()
                If store.FileExists(FileName) Then
                    Using reader As New StreamReader(store.OpenFile(FileName, FileMode.Open))
                        Do While reader.Peek() >= 0
                            Dim pair = reader.ReadLine().Split(vbTab)
                            ' Values read back after a restart are strings, unlike the phone's
                            ' settings, which serialize each value and return it with its type.
                            values(pair(0)) = pair(1)
                        Loop
                    End Using
                End If
            End Using
        End Sub

        Public Function Contains(key As String) As Boolean
            Return values.ContainsKey(key)
        End Function

        Public Sub Add(key As String, value As Object)
            values.Add(key, value)
        End Sub

        Default Public Property Item(key As String) As Object
            Get
                Return values(key)
            End Get
            Set(value As Object)
                values(key) = value
            End Set
        End Property

        Public Sub Save()
            Using store = IsolatedStorageFile.GetUserStoreForApplication(), writer As New StreamWriter(store.CreateFile(FileName))
                For Each pair In values
                    writer.WriteLine(pair.Key & vbTab & pair.Value.ToString())
                Next
            End Using
        End Sub
    End Class

End Namespace

Namespace System.Net

    ' Stands in for the Windows Phone platform's HttpUtility, handing on to .NET's WebUtility.
    Public NotInheritable Class HttpUtility
        Public Shared Function HtmlDecode(html As String) As String
            Return WebUtility.HtmlDecode(html)
        End Function
    End Class

End Namespace
