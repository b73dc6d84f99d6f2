/*
 * Code-behind for a WPF page whose only logic is loading its XAML in the constructor.
 */
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.Setup
{
    /// <summary>
    /// ElectricGearPage.xaml の相互作用ロジック
    /// </summary>
    public partial class ElectricGearPage : Page
    {
        public ElectricGearPage()
        {
            InitializeComponent();
        }
    }
}
