/*
 * Page code-behind that only builds its XAML-defined content and adds no logic.
 */
using System.Windows.Controls;

namespace BlockEditor2.View.Pages
{
    /// <summary>
    /// BlockSettingEmpty
    /// </summary>
    public partial class BlockSettingEmpty : Page
    {
        public BlockSettingEmpty()
        {
            InitializeComponent();
        }
    }
}
