/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting62h
    /// </summary>
    public partial class BlockSetting62h : Page
    {
        public BlockSetting62h()
        {
            InitializeComponent();
        }
    }
}
