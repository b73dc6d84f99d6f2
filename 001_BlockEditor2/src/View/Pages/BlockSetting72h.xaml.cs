/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting72h
    /// </summary>
    public partial class BlockSetting72h : Page
    {
        public BlockSetting72h()
        {
            InitializeComponent();
        }
    }
}
