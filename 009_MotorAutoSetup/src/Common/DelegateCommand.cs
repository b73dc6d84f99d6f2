using System;

namespace MotorAutoSetup.Common
{
    /// <summary>
    /// The command type of this library's view models: SolveRex's DelegateCommand.
    /// </summary>
    public class DelegateCommand : SolveRex.ViewModel.DelegateCommand
    {
        public DelegateCommand(Action executeAction)
            : base(executeAction)
        {
        }
    }
}
