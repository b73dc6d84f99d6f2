/*
 * Lists the two zoom modes: stepwise or by ratio.
 */
using System.Windows;
using System.Windows.Forms;

namespace SampleProject.UserControls
{
    public enum ZoomType
    {
        Step,
        Ratio,
    }
}
