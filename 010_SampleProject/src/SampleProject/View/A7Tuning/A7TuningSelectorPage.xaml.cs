/*
 * Only loads the page's XAML through InitializeComponent and holds no other logic.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel;

namespace SampleProject.View.A7Tuning
{
    public partial class A7TuningSelectorPage : Page
    {
        public A7TuningSelectorPage()
        {
            InitializeComponent();
        }
    }
}
