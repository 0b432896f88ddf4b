Imports System.IO
Imports Xunit

''' <summary>
''' xUnit shares one WebStandIn across this class's tests, but each test gets a new instance and so
''' a Phone with a fresh home.
''' </summary>
Public Class WebTests
    Implements IClassFixture(Of WebStandIn)
    ReadOnly phone As New Phone
    ReadOnly web As WebStandIn

    Public Sub New(web As WebStandIn)
        Me.web = web
        ' The app's web requests go through the server until a test changes Proxy.
        phone.Proxy = web.Address
    End Sub

    Function History(entry As String) As String
        Return Path.Combine(phone.Store(), "History", entry & ".txt")
    End Function

    <Fact>
    Public Sub LookUpFetchesAnEntrySavesItAndThenReadsItFromHistory()
        Dim apple = "OutPutTextBlock: 基本释义" & vbLf & "apple [ˈæpəl]" & vbLf & "n. 苹果" & vbLf & vbLf &
                    "网络释义" & vbLf & "apple pie: 苹果派; " & vbLf & "apple tree: 苹果树; "
        Dim book = "OutPutTextBlock: 基本释义" & vbLf & "book [bʊk]" & vbLf & "n. 书" & vbLf & "v. 预订"
        ' The lookup of "word" is left for "apple" before its answer comes.
        Dim commands = {"type SearchBox word", "tap 查询", "type SearchBox apple", "tap 查询", "wait 1", "show",
                        "type SearchBox book", "key SearchBox Enter", "wait 1", "show"}
        ' Splitting at the ApplicationBar: line of each show puts the apple answer in shown(0) and
        ' the book answer in shown(1).
        Dim shown = phone.Run(commands).Split("ApplicationBar:")
        Assert.Contains(apple, shown(0))
        Assert.Contains(book, shown(1))
        ' The overtaken word lookup must leave no 单词 in the apple display or in apple's history
        ' file.
        Assert.DoesNotContain("单词", shown(0) & File.ReadAllText(History("apple")))
        ' The home is kept, so with the web down both entries must come from the history the first
        ' run saved.
        phone.Proxy = WebStandIn.Down
        shown = phone.Run(commands).Split("ApplicationBar:")
        Assert.Contains(apple, shown(0))
        Assert.Contains(book, shown(1))
    End Sub

    <Fact>
    Public Sub ExampleSentencesAreAppendedAndSavedOnce()
        Dim sentences = "例句:" & vbLf & "(1): This book is about apples & pears.   这本书讲的是苹果和梨。" & vbLf &
                        "(2): Can I book a table for two?   我能订一张两人桌吗？"
        Assert.Contains(sentences, phone.Run("type SearchBox book", "tap 查询", "wait 1", "tap 例句", "wait 1", "show"))
        Assert.Contains(sentences, File.ReadAllText(History("book")).Replace(vbCr, ""))
        phone.Proxy = WebStandIn.Down
        Dim output = phone.Run("type SearchBox book", "tap 查询", "tap 例句", "wait 1", "show")
        ' With the web down, the sentences must come from saved history and end the shown text.
        Assert.Contains(sentences & vbLf & vbLf & "ApplicationBar:", output)
    End Sub

    <Fact>
    Public Sub ImportFilesEachListedRecordingAndPlaysItAfter()
        ' A download left from an earlier run, and the folder imported twice.
        Directory.CreateDirectory(Path.Combine(phone.Store(), "shared", "transfers"))
        File.WriteAllText(Path.Combine(phone.Store(), "shared", "transfers", "apple.wav"), "")
        Dim output = phone.Run("tap 导入发音", "type TextBox1 127.0.0.1", "type TextBox2 " & web.Port, "tap 开始导入", "wait 2",
                               "tap 开始导入", "wait 2", "show", "back", "type SearchBox apple", "tap 发音")
        ' Two recordings are counted even after importing twice over the leftover file.
        Assert.Contains("FileCountTextBlock: 2" & vbLf & "TextBlock6: 2", output)
        ' An empty file holds no sound, so a 0.50 s clip for apple shows the import replaced the
        ' leftover.
        Assert.Contains("[SoundEffect] 0.50 s, 8000 Hz", output)
        Assert.True(File.Exists(Path.Combine(phone.Store(), "TTS", "b", "book.wav")))
        Dim settings = Path.Combine(phone.Store(), "ApplicationSettings.txt")
        ' A finished import leaves IsDownLoading at No, and FailedImport then sets it to Yes in
        ' the same settings file.
        Assert.Contains("IsDownLoading" & vbTab & "No", File.ReadAllText(settings))
        Assert.Contains("[MessageBox] 请查看IP及端口设置是否正确。", phone.Run(Phone.FailedImport))
        Assert.Contains("IsDownLoading" & vbTab & "Yes", File.ReadAllText(settings))
    End Sub

    <Fact>
    Public Sub LookUpAndExamplesAnswerBadInputAndFailures()
        Dim output = phone.Run("type SearchBox", "tap 例句", "tap 查询", "type SearchBox " & New String("a"c, 200), "tap 查询",
                               "type SearchBox look up", "tap 查询", "wait 1", "show", "type SearchBox foo bar", "tap 查询", "wait 1")
        ' Empty input with 例句, empty input with 查询, then 200 letters give these three messages in
        ' this order.
        Assert.Contains("[MessageBox] 你想查什么呀？" & vbLf & "[MessageBox] 你什么都没有输入呢还！" & vbLf & "[MessageBox] 太长啦!", output)
        Assert.Contains("OutPutTextBlock: 机器翻译: 看 up" & vbLf & vbLf & "基本释义" & vbLf & "查找" & vbLf & "好转", output)
        Assert.Contains("[MessageBox] An error occured", output)
        ' foo bar gets a history file even though its run shows an error.
        Assert.True(File.Exists(History("foo bar")))
        phone.Proxy = WebStandIn.Down
        ' Through a refusing proxy, the failure's text appears as the lookup's output.
        Assert.Contains("OutPutTextBlock: Connection refused", phone.Run("type SearchBox pear", "tap 查询", "wait 1", "show"))
    End Sub
End Class
