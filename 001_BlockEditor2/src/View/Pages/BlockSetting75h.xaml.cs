/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting75h
    /// </summary>
    public partial class BlockSetting75h : Page
    {
        public BlockSetting75h()
        {
            InitializeComponent();
        }
    }
}
