' Stands in for a Windows Phone: starts WebDict on the manifest's first page, runs its UI thread, and
' takes the user's touches and keys as commands on standard input, one a line (see README.md).
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls
Imports Microsoft.Phone.Shell

Module Emulator
    ReadOnly queue As New BlockingCollection(Of Action)
    Dim running As Boolean = True

    ' Brings web responses, transfers and timer ticks back to the UI thread, as on the phone.
    Class UIThreadContext
        Inherits SynchronizationContext

        ''' <summary>
        ''' Unlike the base SynchronizationContext, which runs posted work on the thread pool, this
        ''' queues it for Main's loop, so awaited work resumes on the UI thread.
        ''' </summary>
        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            queue.Add(Sub() d(state))
        End Sub

        ''' <summary>
        ''' Returns the same context, where the base class returns a new plain one, so a captured
        ''' copy still posts to the UI queue.
        ''' </summary>
        Public Overrides Function CreateCopy() As SynchronizationContext
            Return Me
        End Function
    End Class

    Sub Main()
        SynchronizationContext.SetSynchronizationContext(New UIThreadContext)
        Dim frame As PhoneApplicationFrame = New WebDict.App().RootVisual
        Dim manifest = XElement.Load(GetType(WebDict.App).Assembly.GetManifestResourceStream("WMAppManifest.xml"))
        Dim defaultTask = manifest.Descendants().First(Function(e) e.Name.LocalName = "DefaultTask")
        frame.NavigationService.Navigate(New Uri("/" & defaultTask.Attribute("NavigationPage").Value, UriKind.Relative))
        ' Commands are read on a thread of their own, so the phone runs on while wait sleeps.
        Dim reader As New Thread(
            Sub()
                Dim line = Console.ReadLine()
                Do While line IsNot Nothing
                    Dim command = line
                    If command.StartsWith("wait ") Then
                        Thread.Sleep(TimeSpan.FromSeconds(Double.Parse(command.Substring(5))))
                    Else
                        queue.Add(Sub() Run(frame.NavigationService, command))
                    End If
                    line = Console.ReadLine()
                Loop
                queue.Add(Sub() running = False)
            End Sub) With {.IsBackground = True}
        reader.Start()
        Do While running
            queue.Take()()
        Loop
    End Sub

    Sub Run(navigation As NavigationService, command As String)
        Dim page = navigation.Content
        Dim words = command.Split(" "c, 3)
        Dim element As FrameworkElement = If(words.Length > 1, page.FindName(words(1)), Nothing)
        Select Case words(0)
            Case "type"
                Dim box As TextBox = element
                box.RaiseGotFocus()
                box.Text = If(box.SelectionLength > 0, "", box.Text) & If(words.Length > 2, words(2), "")
            Case "key"
                element.RaiseKeyDown(New KeyEventArgs([Enum].Parse(GetType(Key), words(2))))
            Case "tap", "doubletap", "hold"
                If TypeOf element Is ListBox AndAlso words.Length = 3 Then
                    CType(element, ListBox).SelectedIndex = Integer.Parse(words(2))
                    If words(0) = "tap" Then element.RaiseTap()
                    If words(0) = "doubletap" Then element.RaiseDoubleTap()
                    If words(0) = "hold" Then element.RaiseHold()
                Else
                    Dim label = command.Substring(4)
                    Dim item = AppBar(page).FirstOrDefault(Function(i) i.Text = label)
                    Dim button = Visible(page).OfType(Of Button).FirstOrDefault(Function(b) b.Name = label OrElse CStr(b.Content) = label)
                    If item IsNot Nothing Then
                        item.RaiseClick()
                    ElseIf button IsNot Nothing Then
                        button.RaiseClick()
                    Else
                        Console.WriteLine("nothing to tap: " & label)
                    End If
                End If
            Case "back"
                ' With nothing to go back to, back ends the run, as the phone's back key closes an
                ' app on its first page.
                If navigation.BackStack.Count = 0 Then running = False Else navigation.GoBack()
            Case "show"
                Show(page)
            Case Else
                Console.WriteLine("unknown command: " & command)
        End Select
    End Sub

    Function AppBar(page As PhoneApplicationPage) As IEnumerable(Of ApplicationBarMenuItem)
        If page.ApplicationBar Is Nothing Then Return {}
        Return page.ApplicationBar.Buttons.Cast(Of ApplicationBarMenuItem).Concat(page.ApplicationBar.MenuItems.Cast(Of ApplicationBarMenuItem))
    End Function

    Iterator Function Visible(element As FrameworkElement) As IEnumerable(Of FrameworkElement)
        If element.Visibility = Visibility.Collapsed Then Return
        Yield element
        For Each child In element.Children
            For Each descendant In Visible(child)
                Yield descendant
            Next
        Next
    End Function

    Sub Show(page As PhoneApplicationPage)
        For Each element In Visible(page).Where(Function(e) e.Name IsNot Nothing)
            If TypeOf element Is TextBlock OrElse TypeOf element Is TextBox Then
                Console.WriteLine(element.Name & ": " & CObj(element).Text)
            ElseIf TypeOf element Is Button Then
                Console.WriteLine(element.Name & ": [" & CObj(element).Content & "]")
            ElseIf TypeOf element Is ProgressBar AndAlso CObj(element).IsIndeterminate Then
                Console.WriteLine(element.Name & ": running")
            ElseIf TypeOf element Is ListBox Then
                Dim list As ListBox = element
                Console.WriteLine(element.Name & ":")
                For i = 0 To list.Items.Count - 1
                    Console.WriteLine(If(i = list.SelectedIndex, " *", "  ") & i & ": " & list.Items(i).Text)
                Next
            End If
        Next
        If AppBar(page).Any() Then Console.WriteLine("ApplicationBar: " & String.Join(" | ", AppBar(page).Select(Function(i) i.Text)))
    End Sub
End Module
