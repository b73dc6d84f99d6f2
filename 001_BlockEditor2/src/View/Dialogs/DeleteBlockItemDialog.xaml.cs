/*
 * Code-behind that only loads the dialog's layout defined in XAML.
 */
namespace BlockEditor2.View.Dialogs;

public partial class DeleteBlockItemDialog : System.Windows.Controls.Page
{
    public DeleteBlockItemDialog()
    {
        InitializeComponent();
    }
}
