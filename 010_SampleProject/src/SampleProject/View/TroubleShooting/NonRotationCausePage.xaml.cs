/*
 * Code-behind for the non-rotation cause page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.TroubleShooting
{
    public partial class NonRotationCausePage : Page
    {
        public NonRotationCausePage()
        {
            InitializeComponent();
        }
    }
}
