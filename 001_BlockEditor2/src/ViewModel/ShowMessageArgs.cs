/*
 * Carries a message text and its MessageDialog type to an event handler, along with a settable
 * MessageBoxResult.
 */
using SolveRex;
using System;
using System.Windows;

namespace BlockEditor2.ViewModel
{
    public class ShowMessageArgs:EventArgs
    {
        public string Message { get; set; }
        public MessageDialog.MessageTypes Type { get; set; }
        public MessageBoxResult Result { get; set; }
    }
}
