/*
 * Carries a message text, its dialog type, and a MessageBoxResult for the reply.
 */
using System;
using System.Windows;

namespace Gantry.ViewModel
{
    public class ShowMessageArgs: EventArgs
    {
        public string Message { get; set; }

        public SolveRex.MessageDialog.MessageTypes Type { get; set; }

        public MessageBoxResult Result { get; set; }
    }
}
