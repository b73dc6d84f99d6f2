/*
 * Code-behind for a WPF page whose constructor only builds the XAML-defined content and adds no
 * behaviour of its own.
 */
using System.Windows.Controls;

namespace SampleProject.View.AmpConnect
{
    /// <summary>
    /// ConnectAmpSelectDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ConnectAmpSelectDialog : Page
    {
        public ConnectAmpSelectDialog()
        {
            InitializeComponent();
        }
    }
}
