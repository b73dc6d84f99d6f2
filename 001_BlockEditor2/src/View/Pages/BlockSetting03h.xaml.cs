/*
 * Code-behind that only loads this settings page's layout from XAML.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages;

public partial class BlockSetting03h : System.Windows.Controls.Page
{
    public BlockSetting03h()
    {
        InitializeComponent();
    }
}
