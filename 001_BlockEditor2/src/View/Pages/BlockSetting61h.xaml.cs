/*
 * Code-behind that only loads this settings page's layout from XAML.
 */
namespace BlockEditor2.View.Pages;

public partial class BlockSetting61h : System.Windows.Controls.Page
{
    public BlockSetting61h()
    {
        InitializeComponent();
    }
}
