Imports System.IO
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each test, so each test starts from its own phone field.
''' </summary>
Public Class MainPageTests
    ReadOnly phone As New Phone

    <Fact>
    Public Sub StartShowsTheNewestHistoryEntryOrTheHint()
        ' With no history the start shows the hint box; once an entry exists, a start shows none
        ' and fills the search box and output from it.
        Assert.Contains("[MessageBox] 查询历史会自动保存。", phone.Run())
        phone.AddHistory("apple", "apple [ˈæpəl]" & vbLf & "n. 苹果")
        Dim output = phone.Run("show")
        Assert.DoesNotContain("[MessageBox]", output)
        Assert.Contains("SearchBox: apple" & vbLf & "OutPutTextBlock: apple [ˈæpəl]" & vbLf & "n. 苹果", output)
    End Sub

    <Fact>
    Public Sub HistoryListsOpensCopiesAndDeletesEntries()
        phone.AddHistory("apple", "n. 苹果")
        phone.AddHistory("book", "n. 书")
        Dim output = phone.Run("tap 历史", "show", "tap 历史", "show", "tap 历史", "tap ListBox1 1", "show",
                               "doubletap ListBox1 0", "show", "tap 历史", "hold ListBox1 0", "show")
        ' Show prints the ApplicationBar line last, so chunk i of the split holds the screen
        ' printed by show number i, plus any output before it.
        Dim shown = output.Split("ApplicationBar:")
        ' The test doesn't fix the order of the two entries, so it reads the word listed
        ' unselected at index 0 and takes the other as second.
        Dim first = Split(shown(0), vbLf).First(Function(l) l.StartsWith("  0: ")).Substring(5)
        Dim second = If(first = "apple", "book", "apple")
        Assert.Contains("ListBox1:" & vbLf & "  0: " & first & vbLf & "  1: " & second, shown(0))
        Assert.DoesNotContain("ListBox1", shown(1))
        ' Tapping index 1 selected it, marked by " *1", and loaded its word while the list stayed
        ' open.
        Assert.Contains("SearchBox: " & second & vbLf & "ListBox1:" & vbLf & "  0: " & first & vbLf & " *1: " & second, shown(2))
        Assert.DoesNotContain("ListBox1", shown(3))
        Assert.Contains("SearchBox: " & first & vbLf & "OutPutTextBlock: n. " & If(first = "apple", "苹果", "书"), shown(3))
        ' Holding index 0 deleted that entry: the other word moves up to index 0 and the search
        ' box is cleared.
        Assert.Contains("SearchBox: " & vbLf & "ListBox1:" & vbLf & "  0: " & second & vbLf, shown(4))
        Assert.False(File.Exists(Path.Combine(phone.Store(), "History", first & ".txt")))
    End Sub

    <Fact>
    Public Sub HistoryListsThirtyEntriesAtMost()
        ' There are 31 entries, but only indices 0 to 29 may appear, so the list stops at 30.
        For i = 1 To 31
            phone.AddHistory("word" & i, "")
        Next
        Dim output = phone.Run("tap 历史", "show")
        Assert.Contains("  29: ", output)
        Assert.DoesNotContain("  30: ", output)
    End Sub

    <Fact>
    Public Sub ResetSetsTheImportStatusToNo()
        Dim reset = {"type SearchBox i_reset", "tap 查询"}
        Dim output = phone.Run(reset.Append("tap 导入发音").ToArray())
        Assert.Contains("[MessageBox] TTS发音导入状态已经重置", output)
        Assert.Contains("[MessageBox] 请注意：导入过程一旦开始将不能取消", output)
        ' The reset is checked twice, once from a fresh start and once after the commands in
        ' Phone.FailedImport.
        phone.Run(Phone.FailedImport)
        output = phone.Run(reset.Concat({"tap 导入发音", "show"}).ToArray())
        Assert.Contains("[MessageBox] TTS发音导入状态已经重置", output)
        Assert.Contains("[MessageBox] 请注意：导入过程一旦开始将不能取消", output)
        Assert.Contains("TextBox1: http://", output)
    End Sub

    <Fact>
    Public Sub ImportMenuOpensImportsPageUnlessAnImportRuns()
        Dim output = phone.Run("tap 导入发音", "show")
        Assert.DoesNotContain("请注意", output)
        Assert.Contains("TextBlock4: 1. 在电脑上下载HFS", output)
        output = phone.Run(Phone.FailedImport.Concat({"tap 导入发音", "show"}).ToArray())
        Assert.Contains("[MessageBox] 请等待当前的导入完成。", output)
        Assert.Contains("SearchBox: ", output.Split("请等待当前的导入完成。").Last())
    End Sub

    <Fact>
    Public Sub SpeakPlaysEachWordOnATickOfItsOwn()
        For Each word In {"a/apple", "b/book"}
            Directory.CreateDirectory(Path.Combine(phone.Store(), "TTS", word(0)))
            ' word(0) is the first letter, so the files land in TTS/a/apple.wav and
            ' TTS/b/book.wav.
            File.Copy(Path.Combine(AppContext.BaseDirectory, "tts", word & ".wav"), Path.Combine(phone.Store(), "TTS", word & ".wav"))
        Next
        Dim output = phone.Run("type SearchBox book apple", "tap 发音", "wait 0.6", "show", "wait 1.2",
                               "type SearchBox", "tap 发音", "type SearchBox 7up", "tap 发音")
        Dim book = output.IndexOf("[SoundEffect] 0.25 s, 11025 Hz")
        Dim shown = output.IndexOf("SearchBox: book apple")
        Dim apple = output.IndexOf("[SoundEffect] 0.50 s, 8000 Hz")
        ' Each WAV prints its own length and rate, which shows which word played; book before the
        ' show and apple after it means apple waited for a later tick.
        Assert.True(book >= 0 AndAlso book < shown AndAlso shown < apple, output)
        Assert.Contains("[MessageBox] 你什么都没写啊！", output)
        Assert.Contains("[MessageBox] 7up$%^&*^%^$^&#@#!@#$%^&$%#" & vbLf & "你喜欢这么玩儿？", output)
    End Sub
End Class
