' Stands in for the Windows Phone platform: Silverlight's System.Windows, with its controls, input and
' navigation. Application.LoadComponent reads a page's embedded XAML into these elements.
Imports System.Windows.Input
Imports System.Windows.Navigation
Imports Microsoft.Phone.Controls

Namespace System.Windows

    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    Public Enum TextWrapping
        NoWrap
        Wrap
    End Enum

    Public Structure Thickness
        Public Left, Top, Right, Bottom As Double

        Public Sub New(left As Double, top As Double, right As Double, bottom As Double)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub
    End Structure

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub RoutedEventHandler(sender As Object, e As RoutedEventArgs)

    Public Class UIElement
        Public Property Visibility As Visibility
        Public Event GotFocus As RoutedEventHandler
        Public Event KeyDown As EventHandler(Of KeyEventArgs)
        Public Event Tap As EventHandler(Of GestureEventArgs)
        Public Event DoubleTap As EventHandler(Of GestureEventArgs)
        Public Event Hold As EventHandler(Of GestureEventArgs)

        Public Function Focus() As Boolean
            ' Always True and raises no GotFocus, while on the phone focusing a control raises
            ' GotFocus; the emulator raises it itself before typing.
            Return True
        End Function

        ' There is no screen to lay out.
        Public Sub UpdateLayout()
        End Sub

        ' The emulator raises these as the user's touches and keys.
        Public Sub RaiseGotFocus()
            RaiseEvent GotFocus(Me, New RoutedEventArgs)
        End Sub

        Public Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub

        Public Sub RaiseTap()
            RaiseEvent Tap(Me, New GestureEventArgs)
        End Sub

        Public Sub RaiseDoubleTap()
            RaiseEvent DoubleTap(Me, New GestureEventArgs)
        End Sub

        Public Sub RaiseHold()
            RaiseEvent Hold(Me, New GestureEventArgs)
        End Sub
    End Class

    Public Class FrameworkElement
        Inherits UIElement
        Public Property Name As String
        Public Property Width As Double
        Public ReadOnly Children As New List(Of FrameworkElement)

        Public Function FindName(name As String) As Object
            For Each child In Children
                Dim found = If(child.Name = name, child, child.FindName(name))
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

    Public NotInheritable Class MessageBox
        Public Shared Sub Show(messageBoxText As String)
            ' Prints and returns at once, while the phone shows a modal box that blocks until it
            ' is dismissed.
            Console.WriteLine("[MessageBox] " & messageBoxText)
        End Sub
    End Class

    Public Class Application
        Public Shared Property Current As Application
        Public Property RootVisual As UIElement

        Public Sub New()
            Current = Me
        End Sub

        ' Reads "/Assembly;component/Name.xaml", embedded in the component's assembly under Name.xaml.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
            Dim name = resourceLocator.OriginalString.Substring(resourceLocator.OriginalString.IndexOf("component/") + 10)
            Using stream = component.GetType().Assembly.GetManifestResourceStream(name)
                Load(XElement.Load(stream), component, component)
            End Using
        End Sub

        ' Sets the plain attributes that name a property, wires each event attribute to the page's method
        ' of that name and skips the rest, such as Grid.Row or x:Class. A tag such as
        ' PhoneApplicationPage.ApplicationBar sets that property, or adds to it when it is a list.
        Private Shared Sub Load(xaml As XElement, target As Object, page As Object)
            Dim type = target.GetType()
            For Each attribute In xaml.Attributes()
                Dim handled = type.GetEvent(attribute.Name.LocalName)
                Dim [property] = type.GetProperty(attribute.Name.LocalName)
                If handled IsNot Nothing Then
                    handled.AddEventHandler(target, [Delegate].CreateDelegate(handled.EventHandlerType, page, attribute.Value))
                ElseIf [property] IsNot Nothing AndAlso (attribute.Name.Namespace = XNamespace.None OrElse attribute.Name.LocalName = "Name") Then
                    ' Only enums and types that Convert.ChangeType handles are read, unlike the
                    ' XAML parser, which also turns text such as "12,0" into a Thickness.
                    [property].SetValue(target, If([property].PropertyType.IsEnum,
                        [Enum].Parse([property].PropertyType, attribute.Value),
                        Convert.ChangeType(attribute.Value, [property].PropertyType)))
                End If
            Next
            For Each child In xaml.Elements()
                Dim parts = child.Name.LocalName.Split("."c)
                Dim [property] = If(parts.Length = 2, type.GetProperty(parts(1)), Nothing)
                If parts.Length = 1 Then
                    CType(target, FrameworkElement).Children.Add(Create(child, page))
                ElseIf [property] IsNot Nothing Then
                    Dim list = TryCast([property].GetValue(target), IList)
                    For Each item In child.Elements()
                        If list IsNot Nothing Then
                            list.Add(Create(item, page))
                        Else
                            [property].SetValue(target, Create(item, page))
                        End If
                    Next
                End If
            Next
        End Sub

        Private Shared Function Create(xaml As XElement, page As Object) As Object
            ' A tag resolves only to a type in this stub's assembly, matched by name alone, while
            ' the XAML parser resolves it through the tag's XML namespace.
            Dim element = Activator.CreateInstance(GetType(Application).Assembly.GetTypes().First(Function(t) t.Name = xaml.Name.LocalName))
            Load(xaml, element, page)
            Return element
        End Function
    End Class

End Namespace

Namespace System.Windows.Controls

    Public Class Grid
        Inherits FrameworkElement
    End Class

    Public Class StackPanel
        Inherits FrameworkElement
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String = ""
        Public Property FontSize As Double
        Public Property Padding As Thickness
        Public Property TextAlignment As TextAlignment
        Public Property TextWrapping As TextWrapping
    End Class

    Public Class TextBox
        Inherits FrameworkElement
        Private _text As String = ""

        ' The selection is always the whole text, from SelectAll, or nothing.
        Public Property SelectionLength As Integer

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                SelectionLength = 0
            End Set
        End Property

        Public Sub SelectAll()
            SelectionLength = Text.Length
        End Sub
    End Class

    Public Class Button
        Inherits FrameworkElement
        Public Property Content As Object
        Public Event Click As RoutedEventHandler

        Public Sub RaiseClick()
            RaiseEvent Click(Me, New RoutedEventArgs)
        End Sub
    End Class

    Public Class ProgressBar
        Inherits FrameworkElement
        Public Property IsIndeterminate As Boolean
    End Class

    Public Class ScrollViewer
        Inherits FrameworkElement
        Public Property VerticalOffset As Double

        Public Sub ScrollToVerticalOffset(offset As Double)
            VerticalOffset = offset
        End Sub
    End Class

    Public Class ListBox
        Inherits FrameworkElement
        Public ReadOnly Property Items As New List(Of Object)
        Public Property SelectedItem As Object

        ' -1 once the selected item is removed from Items.
        Public Property SelectedIndex As Integer
            Get
                Return Items.IndexOf(SelectedItem)
            End Get
            Set(value As Integer)
                SelectedItem = If(value >= 0, Items(value), Nothing)
            End Set
        End Property
    End Class

End Namespace

Namespace System.Windows.Input

    Public Enum Key
        ''' <summary>
        ''' Only four of the platform's keys; a key command that names any other fails in
        ''' Enum.Parse.
        ''' </summary>
        None
        Back
        Enter
        Space
    End Enum

    Public Class KeyEventArgs
        Inherits RoutedEventArgs
        Public ReadOnly Property Key As Key

        Public Sub New(key As Key)
            Me.Key = key
        End Sub
    End Class

    Public Class GestureEventArgs
        Inherits RoutedEventArgs
    End Class

End Namespace

Namespace System.Windows.Navigation

    Public Class NavigationService
        Public ReadOnly BackStack As New Stack(Of PhoneApplicationPage)
        Public Property Content As PhoneApplicationPage

        ' Makes the page class that the XAML's x:Class names, from the application's assembly.
        Public Sub Navigate(source As Uri)
            Dim app = Application.Current.GetType().Assembly
            Dim page As PhoneApplicationPage
            Using stream = app.GetManifestResourceStream(source.OriginalString.TrimStart("/"c))
                Dim xaml = XElement.Load(stream)
                page = Activator.CreateInstance(app.GetType(xaml.Attribute(XNamespace.Get("http://schemas.microsoft.com/winfx/2006/xaml") + "Class").Value))
            End Using
            page.NavigationService = Me
            If Content IsNot Nothing Then BackStack.Push(Content)
            Content = page
        End Sub

        Public Sub GoBack()
            Content = BackStack.Pop()
        End Sub
    End Class

End Namespace
