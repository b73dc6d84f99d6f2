/*
 * Code-behind for a WPF page that only loads its XAML-defined content and adds no logic of its
 * own.
 */
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.BlockPatternSetting
{
    /// <summary>
    /// Interaction logic for BlockPatternSettingPage.xaml
    /// </summary>
    public partial class BlockPatternSettingPage : Page
    {
        public BlockPatternSettingPage()
        {
            InitializeComponent();
        }
    }
}
