/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSetting70h
    /// </summary>
    public partial class BlockSetting70h : Page
    {
        public BlockSetting70h()
        {
            InitializeComponent();
        }
    }
}
