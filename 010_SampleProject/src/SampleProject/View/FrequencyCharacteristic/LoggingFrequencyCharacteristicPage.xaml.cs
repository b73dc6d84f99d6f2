/*
 * Code-behind for a page that only loads its XAML layout in the constructor and has no event
 * handlers of its own.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.FrequencyCharacteristic
{
    /// <summary>
    /// LoggingFrequencyCharacteristicPage.xaml の相互作用ロジック
    /// </summary>
    public partial class LoggingFrequencyCharacteristicPage : Page
    {
        /// <summary>初期化処理</summary>
        public LoggingFrequencyCharacteristicPage()
        {
            InitializeComponent();
        }
    }
}
