/*
 * Code-behind for the electronic gear page; it only loads its XAML through InitializeComponent.
 */
using System.Windows.Controls;

namespace SampleProject.View.ElectronicGear
{
    /// <summary>
    /// ElectronicGearPage.xaml の相互作用ロジック
    /// </summary>
    public partial class ElectronicGearPage : Page
    {
        public ElectronicGearPage()
        {
            InitializeComponent();
        }
    }
}
