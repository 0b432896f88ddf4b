<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainPage
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage
    
    '''<summary>
    '''LayoutRoot 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''TitlePanel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel
    
    '''<summary>
    '''SearchBox 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents SearchBox As Global.System.Windows.Controls.TextBox
    
    '''<summary>
    '''Progressbar1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents Progressbar1 As Global.System.Windows.Controls.ProgressBar
    
    '''<summary>
    '''ListBox1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents ListBox1 As Global.System.Windows.Controls.ListBox
    
    '''<summary>
    '''ContentPanel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''OutPutScrollViewer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents OutPutScrollViewer As Global.System.Windows.Controls.ScrollViewer
    
    '''<summary>
    '''OutPutTextBlock 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的类型或名称时，请将它移动到设计器文件中并更改它们的访问修饰符。
    '''</remarks>
    Friend WithEvents OutPutTextBlock As Global.System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
        Else
            _contentLoaded = True
            Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/WebDict;component/MainPage.xaml", Global.System.UriKind.Relative))
            Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
            Me.TitlePanel = CType(Me.FindName("TitlePanel"), Global.System.Windows.Controls.StackPanel)
            Me.SearchBox = CType(Me.FindName("SearchBox"), Global.System.Windows.Controls.TextBox)
            Me.Progressbar1 = CType(Me.FindName("Progressbar1"), Global.System.Windows.Controls.ProgressBar)
            Me.ListBox1 = CType(Me.FindName("ListBox1"), Global.System.Windows.Controls.ListBox)
            Me.ContentPanel = CType(Me.FindName("ContentPanel"), Global.System.Windows.Controls.Grid)
            Me.OutPutScrollViewer = CType(Me.FindName("OutPutScrollViewer"), Global.System.Windows.Controls.ScrollViewer)
            Me.OutPutTextBlock = CType(Me.FindName("OutPutTextBlock"), Global.System.Windows.Controls.TextBlock)
        End If
    End Sub
End Class
