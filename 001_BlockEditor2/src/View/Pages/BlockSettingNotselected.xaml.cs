/*
 * Code-behind that only loads this page's layout defined in XAML.
 */
namespace BlockEditor2.View.Pages;

public partial class BlockSettingNotselected : System.Windows.Controls.Page
{
    public BlockSettingNotselected()
    {
        InitializeComponent();
    }
}
