/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting71h
    /// </summary>
    public partial class BlockSetting71h : Page
    {
        public BlockSetting71h()
        {
            InitializeComponent();
        }
    }
}
