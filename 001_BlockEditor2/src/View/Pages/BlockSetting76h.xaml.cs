/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting76h
    /// </summary>
    public partial class BlockSetting76h : Page
    {
        public BlockSetting76h()
        {
            InitializeComponent();
        }
    }
}
