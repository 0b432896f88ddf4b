Partial Public Class ImportsPage
    Inherits Microsoft.Phone.Controls.PhoneApplicationPage

    '''<summary>
    '''LayoutRoot 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid

    '''<summary>
    '''TitlePanel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TitlePanel As Global.System.Windows.Controls.StackPanel

    '''<summary>
    '''ApplicationTitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents ApplicationTitle As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''ContentPanel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents ContentPanel As Global.System.Windows.Controls.Grid

    '''<summary>
    '''TextBox1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBox1 As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''TextBox2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBox2 As Global.System.Windows.Controls.TextBox

    '''<summary>
    '''TextBlock3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBlock3 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBlock1 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''Download 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents Download As Global.System.Windows.Controls.Button

    '''<summary>
    '''TextBlock2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBlock2 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''FileCountTextBlock 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents FileCountTextBlock As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBlock4 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBlock5 As Global.System.Windows.Controls.TextBlock

    '''<summary>
    '''TextBlock6 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改字段的声明顺序，请将该字段的声明从设计器文件移动到代码隐藏文件。
    '''</remarks>
    Friend WithEvents TextBlock6 As Global.System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/WebDict;component/ImportsPage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"),Global.System.Windows.Controls.Grid)
        Me.TitlePanel = CType(Me.FindName("TitlePanel"),Global.System.Windows.Controls.StackPanel)
        Me.ApplicationTitle = CType(Me.FindName("ApplicationTitle"),Global.System.Windows.Controls.TextBlock)
        Me.ContentPanel = CType(Me.FindName("ContentPanel"),Global.System.Windows.Controls.Grid)
        Me.TextBox1 = CType(Me.FindName("TextBox1"),Global.System.Windows.Controls.TextBox)
        Me.TextBox2 = CType(Me.FindName("TextBox2"),Global.System.Windows.Controls.TextBox)
        Me.TextBlock3 = CType(Me.FindName("TextBlock3"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock1 = CType(Me.FindName("TextBlock1"),Global.System.Windows.Controls.TextBlock)
        Me.Download = CType(Me.FindName("Download"),Global.System.Windows.Controls.Button)
        Me.TextBlock2 = CType(Me.FindName("TextBlock2"),Global.System.Windows.Controls.TextBlock)
        Me.FileCountTextBlock = CType(Me.FindName("FileCountTextBlock"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock4 = CType(Me.FindName("TextBlock4"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock5 = CType(Me.FindName("TextBlock5"),Global.System.Windows.Controls.TextBlock)
        Me.TextBlock6 = CType(Me.FindName("TextBlock6"),Global.System.Windows.Controls.TextBlock)
    End Sub
End Class
