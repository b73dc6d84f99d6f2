/*
 * Bare code-behind for the Monitor page; the constructor only loads the content defined in XAML.
 */
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.Monitor
{
    /// <summary>
    /// Monitor.xaml の相互作用ロジック
    /// </summary>
    public partial class Monitor : Page
    {
        public Monitor()
        {
            InitializeComponent();
        }
    }
}
