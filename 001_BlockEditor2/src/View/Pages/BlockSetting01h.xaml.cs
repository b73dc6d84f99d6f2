/*
 * Code-behind that only loads this settings page's layout from XAML.
 */
namespace BlockEditor2.View.Pages;

public partial class BlockSetting01h : System.Windows.Controls.Page
{
    public BlockSetting01h()
    {
        InitializeComponent();
    }
}
