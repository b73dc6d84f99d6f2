/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting74h
    /// </summary>
    public partial class BlockSetting74h : Page
    {
        public BlockSetting74h()
        {
            InitializeComponent();
        }
    }
}
