' Runs a phone dictionary page that shows a cached entry for the typed phrase or, if none is
' cached, fetches a translation, and can append sample sentences and speak the words from stored
' audio. Lookups go from TryGetHistory either to a file under History in isolated storage or to
' SearchYoudao, then Loadxmlcontent and its completion handler. That handler and the
' sample-sentence handler both write the finished output back to History. The shared Phrase field
' ties each asynchronous response to the entry on screen. A history list of at most 30 entries
' shares the screen with the output panel, and only one of the two is visible at a time.
Imports Microsoft.Phone.Controls
Imports System.IO.IsolatedStorage
Imports System.IO
Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports System.Net.NetworkInformation
Imports System.Net
Imports System.Xml
Imports System.Xml.Linq
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class MainPage
    Inherits PhoneApplicationPage

    ''' <summary>
    ''' The phrase of the entry being shown. Each request carries the phrase it was sent with, and
    ''' the completion handlers ignore a response for any other phrase.
    ''' </summary>
    Private Phrase As String
    ''' <summary>
    ''' Holds the most recently loaded sound effect in a field rather than a local, so the page
    ''' keeps a reference to it after SpeakWord returns.
    ''' </summary>
    Private Sound As Microsoft.Xna.Framework.Audio.SoundEffect
    Private resumeMediaPlayerAfterDone As Boolean = True

    ' Constructor
    Public Sub New()

        InitializeComponent()
        ' A missing network is only reported here; offline use still works for phrases already
        ' saved in History.
        If Not NetworkInterface.GetIsNetworkAvailable Then
            MessageBox.Show("没有网络连接。某些功能将不可用。")
        End If
        ' XNA audio used by SpeakWord needs the framework dispatcher pumped, so it is pumped once
        ' at startup and again before each sound plays.
        Microsoft.Xna.Framework.FrameworkDispatcher.Update()
        GetHistoryList()

        ' On startup the first listed history entry is put in the search box and shown from the
        ' cache, so the page opens on an entry instead of a blank panel.
        If ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
            Dim sourcetextblock As TextBlock = ListBox1.SelectedItem
            SearchBox.Text = sourcetextblock.Text
            TryGetHistory()

        End If

    End Sub


    Private Sub LookupBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Typing the command i_reset and tapping the button clears a stuck import flag instead of
        ' looking anything up.
        If SearchBox.Text = "i_reset" Then
            ResetImportStatus()
        Else

            ListBox1.Visibility = Windows.Visibility.Collapsed
            ContentPanel.Visibility = Windows.Visibility.Visible
            ' Only spaces are trimmed, so tabs or line breaks around the text stay part of the
            ' phrase and of its history file name.
            Phrase = SearchBox.Text.Trim(" ")
            If Phrase <> "" Then
                TryGetHistory()
            Else

                MessageBox.Show("你什么都没有输入呢还！")
            End If
        End If
    End Sub

    'Youdao API Begin Here.

    Private Sub Loadxmlcontent(ByVal Phrase As String)

        ' The progress bar is started before the network check; wc_OpenReadCompleted turns it off.
        Me.Progressbar1.IsIndeterminate = True

        Dim URL As String = "http://fanyi.youdao.com/fanyiapi.do?keyfrom=YOUR_KEYFROM&key=YOUR_API_KEY&type=data&doctype=xml&version=1.1&q=" + Uri.EscapeDataString(Phrase)
        Dim wc As New WebClient
        AddHandler wc.OpenReadCompleted, AddressOf wc_OpenReadCompleted
        If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable Then

            ' The phrase is passed as the user state so the completion handler can drop a response
            ' that arrives after the user has moved on to another phrase.
            wc.OpenReadAsync(New Uri(URL), Phrase)
        Else

            MessageBox.Show("这个词不在历史记录中，请联网查询。")
        End If
    End Sub

    Private Sub wc_OpenReadCompleted(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs)
        ' Progress is stopped before the checks so it also ends on failure.
        Me.Progressbar1.IsIndeterminate = False
        ' A stale response still stops the progress bar but adds nothing to the output.
        If e.UserState <> Phrase Then
            Exit Sub
        End If

        If e.Error IsNot Nothing Then
            OutPutTextBlock.Text = e.Error.Message
            Exit Sub
        End If

        ' Output is appended with +=, so it relies on SearchYoudao having cleared the text block
        ' first. A nonzero ErrorCode shows a message, but the remaining elements are still parsed.
        Using response As IO.Stream = e.Result
            Dim rs = XElement.Load(response)
            For Each xelm In rs.Elements
                Select Case xelm.Name
                    Case "ErrorCode"
                        If xelm.Value <> "0" Then
                            MessageBox.Show("An error occured")

                        End If
                    Case "translation"
                        ' The machine translation is shown only for phrases that contain a space;
                        ' single words get only the basic and web sections.
                        If Not IsOneWord(Phrase) Then
                            OutPutTextBlock.Text += "机器翻译: " & xelm.Value & vbCrLf
                        End If
                    Case "basic"
                        ' When a translation line came first, a blank line separates it from the
                        ' basic section. For "hello" the section shows the header, then "hello
                        ' [phonetic]", then one line per explanation.
                        If IsOneWord(Phrase) Then
                            OutPutTextBlock.Text += "基本释义" & vbCrLf
                        Else
                            OutPutTextBlock.Text += vbCrLf & "基本释义" & vbCrLf
                        End If
                        For Each xelm2 In xelm.Elements
                            Select Case xelm2.Name
                                Case "phonetic"
                                    OutPutTextBlock.Text = OutPutTextBlock.Text + Phrase + " [" + xelm2.Value + "]" + vbCrLf
                                Case "explains"
                                    For Each el3 In xelm2.Elements
                                        OutPutTextBlock.Text += el3.Value & vbCrLf
                                    Next
                            End Select
                        Next
                    Case "web"
                        ' Each web entry becomes one line such as "key: value1; value2; ", with a
                        ' trailing separator after the last value.
                        OutPutTextBlock.Text += vbCrLf & "网络释义"
                        For Each xelm3 In xelm.Elements
                            OutPutTextBlock.Text += vbCrLf & xelm3.Elements("key").Value.ToString + ": "
                            For Each el4 As XElement In xelm3.Elements("value").Elements
                                OutPutTextBlock.Text += el4.Value + "; "
                            Next
                        Next
                End Select
            Next
        End Using
        ' The delete must come before SaveEntry, which leaves an existing file untouched.
        If Phrase <> "" And OutPutTextBlock.Text <> "" Then
            Using store As IsolatedStorageFile = System.IO.IsolatedStorage.IsolatedStorageFile.GetUserStoreForApplication()
                If store.FileExists("History/" + Phrase + ".txt") Then
                    store.DeleteFile("History/" + Phrase + ".txt")
                End If
                SaveEntry(Phrase, OutPutTextBlock.Text)
            End Using

        End If

    End Sub
    'Youdao API end here.
    Private Sub SaveEntry(ByVal Entry As String, ByVal Content As String)
        ' The outer handler covers storage and directory errors; the inner one covers the write.
        ' This lets a bad file name get its own hint.
        Try
            Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
                If Not store.DirectoryExists("History") Then
                    store.CreateDirectory("History")
                End If
                ' Nothing is written if the file already exists, so callers that want to refresh a
                ' cached entry delete it first.
                If Not store.FileExists("History/" + Entry + ".txt") Then
                    ' The file is created empty, closed and then reopened for writing. The
                    ' existence check in between reports a create that left no file behind.
                    Dim f As IsolatedStorageFileStream = store.CreateFile("History/" + Entry + ".txt")
                    f.Close()
                    If store.FileExists("History/" + Entry + ".txt") Then
                        Try
                            Using writer As StreamWriter = New StreamWriter(store.OpenFile("History/" + Entry + ".txt", FileMode.Open, FileAccess.Write))
                                writer.WriteLine(Content)
                            End Using
                        Catch f2 As IsolatedStorageException
                            MessageBox.Show(f2.Message + vbCrLf + "可能是输入的字符没有意义。")

                        End Try

                    Else
                        MessageBox.Show("由于未知原因无法保存:" + Entry)
                    End If
                End If
            End Using
        Catch i As IsolatedStorageException
            MessageBox.Show(i.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only the space character counts as a separator. "ice cream" gives False, while a phrase
    ''' split only by a tab or a hyphen counts as one word.
    ''' </summary>
    Private Function IsOneWord(ByVal Query As String) As Boolean
        If Query.IndexOf(" ") = -1 Then
            IsOneWord = True

        Else
            IsOneWord = False
        End If
    End Function

    ''' <summary>
    ''' Speaks each word of the search box in turn. A word is spoken only if it starts with a letter
    ''' and has a file that SpeakWord can find.
    ''' </summary>
    Private Sub SpeakBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SearchBox.Text <> "" Then
            Dim timer As New GameTimer
            timer.UpdateInterval = TimeSpan.FromSeconds(1.2)
            Dim words As String()
            Dim trimmedtext As String = SearchBox.Text.Trim(" ")
            ' Empty pieces from runs of separators are dropped, so "a, b" gives the two words "a"
            ' and "b".
            words = trimmedtext.Split(New Char() {" "c, ","c, "."c, ":"c, ControlChars.Tab})
            Dim wordlist As New List(Of String)
            Dim w As String
            For Each w In words
                If w.Trim <> "" Then
                    wordlist.Add(w)
                End If
            Next w
            Dim NumWords As Integer = wordlist.Count
            ' The text was non-empty, but it held only separators such as ", ." and so gave no
            ' words.
            If NumWords = 0 Then
                MessageBox.Show("你什么都没写啊！")
            ElseIf NumWords = 1 Then
                Dim currentword As String = wordlist(0)
                Dim firstchar As Char = currentword(0)
                If Char.IsLetter(firstchar) Then
                    SpeakWord(currentword)
                Else
                    MessageBox.Show(SearchBox.Text & "$%^&*^%^$^&#@#!@#$%^&$%#" + vbCrLf + "你喜欢这么玩儿？")
                End If
            Else
                ' The timer exists for every branch but is started only when there are two or more
                ' words. The first word is spoken at once and the timer handles the rest.
                timer.Start()
                Dim currentword As String = wordlist(0)
                Dim firstchar As Char = currentword(0)
                If Char.IsLetter(firstchar) Then
                    SpeakWord(currentword)
                Else
                    MessageBox.Show(SearchBox.Text & "$%^&*^%^$^&#@#!@#$%^&$%#" + vbCrLf + "你喜欢这样玩？")

                End If
                Dim intCount As Integer = 1

                ' Each tick speaks one more word. With three words, the second plays about 1.2
                ' seconds after the first and the third 1.2 seconds later; the tick after the last
                ' word stops the timer.
                AddHandler timer.Update, Sub(s2 As Object, e2 As GameTimerEventArgs)

                                             ' Each tick runs on the game timer rather than
                                             ' through SpeakWord's own call, so the dispatcher is
                                             ' pumped here too before a word plays.
                                             Microsoft.Xna.Framework.FrameworkDispatcher.Update()
                                             If intCount < NumWords Then

                                                 currentword = wordlist(intCount)
                                                 firstchar = currentword(0)
                                                 If Char.IsLetter(firstchar) Then
                                                     SpeakWord(currentword)
                                                 Else
                                                     MessageBox.Show(SearchBox.Text & "$%^&*^%^$^&#@#!@#$%^&$%#" + vbCrLf + "Do you like this?")

                                                 End If
                                                 intCount += 1
                                             Else
                                                 timer.Stop()
                                             End If
                                         End Sub
            End If


        Else
            MessageBox.Show("你什么都没写啊！")
        End If
    End Sub
    ''' <summary>
    ''' Plays nothing, without any message, when no audio file exists for the word.
    ''' </summary>
    Private Sub SpeakWord(ByVal Phrase As String)

        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()
            ' Sounds are grouped by their first character, so "apple" is looked up at
            ' TTS/a/apple.wav.
            Dim filename As String = "TTS/" + Phrase(0) + "/" + Phrase + ".wav"
            If store.FileExists(filename) Then
                Using s As IsolatedStorageFileStream = store.OpenFile(filename, FileMode.Open)
                    Sound = SoundEffect.FromStream(s)

                    Microsoft.Xna.Framework.FrameworkDispatcher.Update()
                    Sound.Play()
                End Using
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Selecting all on focus lets new typing replace the previous phrase at once.
    ''' </summary>
    Private Sub SearchBox_GotFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SearchBox.GotFocus
        SearchBox.SelectAll()
    End Sub
    Private Sub SearchBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles SearchBox.KeyDown
        ' Unlike the lookup button, Enter does not check for the reset command or for empty input
        ' before looking up.
        If e.Key = Input.Key.Enter Then
            ListBox1.Visibility = Windows.Visibility.Collapsed
            ContentPanel.Visibility = Windows.Visibility.Visible
            TryGetHistory()

        End If
    End Sub
    ''' <summary>
    ''' Shows the cached entry when a History file exists for the trimmed text; otherwise it fetches
    ''' the entry from the network.
    ''' </summary>
    Private Sub TryGetHistory()
        ListBox1.Visibility = Windows.Visibility.Collapsed
        ContentPanel.Visibility = Visibility.Visible
        Dim phrase As String = SearchBox.Text.Trim(" ")
        ' Setting the shared field here keeps the stale-response checks in both completion
        ' handlers matched to the phrase now on screen.
        Me.Phrase = phrase
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()

            If store.FileExists("History/" + phrase + ".txt") Then
                ' The cached text replaces the output rather than adding to it, since the file
                ' already holds the full output saved earlier.
                OutPutTextBlock.Text = ""
                Try
                    Using reader As StreamReader = New StreamReader(store.OpenFile("History/" + phrase + ".txt", FileMode.Open, FileAccess.Read))
                        OutPutTextBlock.Text += reader.ReadToEnd()
                    End Using
                    OutPutScrollViewer.Focus()
                Catch i As IsolatedStorageException
                    MessageBox.Show(i.Message)
                End Try
            Else
                Call SearchYoudao()

            End If
        End Using
    End Sub
    ''' <summary>
    ''' Clears the output, which the completion handler then fills by appending.
    ''' </summary>
    Private Sub SearchYoudao()
        OutPutTextBlock.Text = ""
        OutPutScrollViewer.Focus()
        Phrase = SearchBox.Text.Trim(" ")
        ' Phrases of 199 characters or fewer are sent; a phrase of 200 or more characters is
        ' rejected with a message.
        If Phrase.Length < 200 Then
            Loadxmlcontent(Phrase)
        Else
            MessageBox.Show("太长啦!")
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch. It takes the names from the end of the store's listing
    ''' backward, keeping at most 30: with 40 files, the indices run from 39 down to 10.
    ''' </summary>
    Private Sub GetHistoryList()
        Dim NumberOfFiles As Integer

        ListBox1.Items.Clear()

        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForApplication()

            If store.DirectoryExists("History") Then

                Dim filenames() As String = store.GetFileNames("History/*.txt")
                NumberOfFiles = filenames.Count()

                For i As Integer = 1 To 30
                    If NumberOfFiles >= i Then
                        Dim current As String = filenames(NumberOfFiles - i)
                        ' The text of each list item is the file name without .txt, which equals
                        ' the phrase it was saved under. Deleting and opening entries rely on
                        ' this.
                        current = current.Replace(".txt", "")
                        Dim T As New TextBlock
                        T.FontSize = 30
                        T.Width = 450
                        T.Padding = New Thickness(5, 10, 5, 10)
                        T.TextAlignment = TextAlignment.Left
                        T.TextWrapping = TextWrapping.Wrap
                        T.Text = current
                        ListBox1.Items.Add(T)
                    End If
                Next

            Else
                ' A missing History folder means nothing has been saved yet, so a hint is shown
                ' instead of an empty list.
                MessageBox.Show("查询历史会自动保存。")
            End If
        End Using

    End Sub
    ''' <summary>
    ''' Toggles between the history list and the output panel. The list is reloaded each time it is
    ''' shown, so entries saved since the last view appear.
    ''' </summary>
    Private Sub HistoryBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If ListBox1.Visibility = Windows.Visibility.Collapsed Then
            ContentPanel.Visibility = Windows.Visibility.Collapsed
            ListBox1.Visibility = Windows.Visibility.Visible
            ListBox1.Focus()
            GetHistoryList()
        Else
            ListBox1.Visibility = Windows.Visibility.Collapsed
            ContentPanel.Visibility = Windows.Visibility.Visible
            OutPutScrollViewer.Focus()

        End If

    End Sub

    Private Sub SamplesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Samples are not loaded while the history list is showing.
        If ListBox1.Visibility = Windows.Visibility.Visible Then

        Else

            ' The samples heading written by wc2_OpenReadCompleted marks output that already has
            ' samples, so tapping again does not append them twice.
            If OutPutTextBlock.Text.IndexOf("例句:") = -1 Then
                Phrase = SearchBox.Text.Trim(" ")
                If Phrase <> "" Then
                    LoadSampleSentences(Phrase)
                Else
                    MessageBox.Show("你想查什么呀？")
                End If
            End If


        End If
    End Sub

    'Web service to get sample sentences.
    Private Sub LoadSampleSentences(ByVal Phrase As String)
        ' The phrase is escaped into the query string, and the request again carries the phrase as
        ' its user state for the stale check.
        Dim URL As String = "http://fy.webxml.com.cn/webservices/EnglishChinese.asmx/TranslatorSentenceString?wordKey=" + Uri.EscapeDataString(Phrase)
        Dim wc2 As New WebClient
        AddHandler wc2.OpenReadCompleted, AddressOf wc2_OpenReadCompleted
        If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable Then
            wc2.OpenReadAsync(New Uri(URL), Phrase)
            ' Here the progress bar starts only after the request is sent, so nothing keeps it
            ' running when the device is offline.
            Me.Progressbar1.IsIndeterminate = True
        Else
            MessageBox.Show("没有网络连接。")
        End If
    End Sub

    Private Sub wc2_OpenReadCompleted(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs)
        Progressbar1.IsIndeterminate = False
        ' Same rule as wc_OpenReadCompleted: a response for another phrase is discarded.
        If e.UserState <> Phrase Then
            Exit Sub
        End If
        If e.Error IsNot Nothing Then
            OutPutTextBlock.Text = e.Error.Message
            Exit Sub
        End If
        ' Samples are appended below the current output, not in place of it. Every child element
        ' becomes a numbered line, with the heading only before the first, so two elements give
        ' "(1): ..." and "(2): ...".
        Dim num As Integer = 1
        Using response As IO.Stream = e.Result
            Dim rs = XElement.Load(response)
            For Each xelm In rs.Elements
                Dim v2 As String = xelm.Value
                ' Bar characters in a sentence are turned into spaces, and HTML entities are
                ' decoded before display.
                v2 = v2.Replace("|", " ")
                If num = 1 Then
                    OutPutTextBlock.Text += vbCrLf + vbCrLf + "例句:" & vbCrLf & "(" + CStr(num) + "): " + System.Net.HttpUtility.HtmlDecode(v2)
                Else
                    OutPutTextBlock.Text += vbCrLf & "(" + CStr(num) + "): " + System.Net.HttpUtility.HtmlDecode(v2).TrimEnd(" ")
                End If
                num += 1
            Next
        End Using

        ' The layout is updated first so that the scroll viewer knows the new text height before
        ' it scrolls toward the samples.
        Me.UpdateLayout()
        OutPutScrollViewer.ScrollToVerticalOffset(300)
        ' The cached entry is replaced so that it includes the samples. A later lookup from
        ' history then shows them, and the heading check stops them being fetched again.
        If Phrase <> "" And OutPutTextBlock.Text <> "" Then
            Using store As IsolatedStorageFile = System.IO.IsolatedStorage.IsolatedStorageFile.GetUserStoreForApplication()
                If store.FileExists("History/" + Phrase + ".txt") Then
                    store.DeleteFile("History/" + Phrase + ".txt")
                End If
                SaveEntry(Phrase, OutPutTextBlock.Text)

            End Using
        End If
    End Sub
    ''' <summary>
    ''' A single tap only copies the entry into the search box; a double tap is needed to show it.
    ''' </summary>
    Private Sub ListBox1_Tap(ByVal sender As System.Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles ListBox1.Tap
        If ListBox1.SelectedIndex <> -1 Then
            Dim FromListboxTextblock As TextBlock = ListBox1.SelectedItem
            SearchBox.Text = FromListboxTextblock.Text
        Else
            MessageBox.Show("双击一个词条来查看释义。")
        End If
    End Sub
    ''' <summary>
    ''' The list item and the file are removed together and only when the file exists, so the list
    ''' and History stay in step.
    ''' </summary>
    Private Sub DeleteListBoxSelectedItem()
        If ListBox1.SelectedIndex <> -1 Then
            Dim FromListboxTextblock As TextBlock = ListBox1.SelectedItem
            Dim phrase As String = FromListboxTextblock.Text
            Using store As IsolatedStorageFile = System.IO.IsolatedStorage.IsolatedStorageFile.GetUserStoreForApplication()
                If store.FileExists("History/" + phrase + ".txt") Then
                    ListBox1.Items.Remove(ListBox1.SelectedItem)
                    store.DeleteFile("History/" + phrase + ".txt")
                    SearchBox.Text = ""
                End If
            End Using
        Else
            MessageBox.Show("长按一个词条将其从历史中删除。")
        End If
    End Sub

    ''' <summary>
    ''' Opens the tapped entry through TryGetHistory, so a listed phrase whose file has gone is
    ''' fetched again from the network.
    ''' </summary>
    Private Sub ListBox1_DoubleTap(ByVal sender As System.Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles ListBox1.DoubleTap
        If ListBox1.SelectedIndex <> -1 Then
            Dim FromListboxTextblock As TextBlock = ListBox1.SelectedItem
            SearchBox.Text = FromListboxTextblock.Text
            TryGetHistory()
            ListBox1.Visibility = Windows.Visibility.Collapsed
            ContentPanel.Visibility = Windows.Visibility.Visible
            OutPutScrollViewer.Focus()
        Else
            MessageBox.Show("双击一个词条来查看释义。")
        End If
    End Sub
    ''' <summary>
    ''' The IsDownLoading setting gates the import page. "Yes" blocks it, "No" warns before going,
    ''' and a missing setting goes without a warning. Any other value, including a non-string, does
    ''' nothing.
    ''' </summary>
    Private Sub Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim settings = IsolatedStorageSettings.ApplicationSettings
        If settings.Contains("IsDownLoading") Then
            Dim downloadstatus As String = TryCast(IsolatedStorageSettings.ApplicationSettings("IsDownLoading"), String)
            If downloadstatus = "Yes" Then
                MessageBox.Show("请等待当前的导入完成。" + vbCrLf + "如果您确定导入过程发生了错误，或者不想继续导入，在搜索框输入 i_reset 然后点<查询>按钮，这将重置导入状态。")
            Else

                If downloadstatus = "No" Then

                    MessageBox.Show("请注意：导入过程一旦开始将不能取消，必须等待完成！")
                    Me.NavigationService.Navigate(New Uri("/ImportsPage.xaml", UriKind.RelativeOrAbsolute))
                End If

            End If
        Else
            Me.NavigationService.Navigate(New Uri("/ImportsPage.xaml", UriKind.RelativeOrAbsolute))

        End If
    End Sub


    Private Sub ListBox1_Hold(ByVal sender As System.Object, ByVal e As System.Windows.Input.GestureEventArgs) Handles ListBox1.Hold
        DeleteListBoxSelectedItem()
    End Sub

    ''' <summary>
    ''' Only the value "Yes" is changed. An existing "No" is left alone with no message, and a
    ''' missing setting is created as "No".
    ''' </summary>
    Private Sub ResetImportStatus()
        Dim Settings = IsolatedStorageSettings.ApplicationSettings
        If Settings.Contains("IsDownLoading") Then
            Dim currentstatus As String = TryCast(IsolatedStorageSettings.ApplicationSettings("IsDownLoading"), String)
            If currentstatus = "Yes" Then
                Settings("IsDownLoading") = "No"
                ' Save persists the change at once instead of waiting for the settings to be saved
                ' when the app closes.
                Settings.Save()

                MessageBox.Show("TTS发音导入状态已经重置，您可以重新再导入。如果导入词条很多，请保持耐心。")
            End If
        Else
            Settings.Add("IsDownLoading", "No")
            Settings.Save()
            MessageBox.Show("TTS发音导入状态已经重置，您可以重新再导入。如果导入词条很多，请保持耐心。")
        End If
    End Sub

End Class
