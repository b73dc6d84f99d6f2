/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting73h
    /// </summary>
    public partial class BlockSetting73h : Page
    {
        public BlockSetting73h()
        {
            InitializeComponent();
        }
    }
}
