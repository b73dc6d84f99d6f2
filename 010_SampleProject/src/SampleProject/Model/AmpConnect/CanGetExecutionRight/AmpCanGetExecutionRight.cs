/*
 * Asks the amplifier whether the execution right can be taken by sending ComCanGetExecutionRight
 * through the driver returned by a delegate. It hands back both the send result and the command's
 * IsUsing flag.
 */
using System;
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A7Command;

namespace SampleProject.Model.AmpConnect.CanGetExecutionRight
{
    /// <summary>
    /// アンプに実行権取得可否要求を送り、その応答を UI 層に渡す
    /// </summary>
    public class AmpCanGetExecutionRight : ICanGetExecutionRight
    {
        private readonly Func<ICom> getCom;

        /// <summary>
        /// The delegate is called again on every request, so whichever driver it returns at that
        /// moment is used.
        /// </summary>
        public AmpCanGetExecutionRight(Func<ICom> getCom)
        {
            this.getCom = getCom;
        }

        /// <inheritdoc/>
        public bool IsEnableGetExecutionRight(out bool isUsing)
        {
            var command = new ComCanGetExecutionRight();
            // A null driver makes the comparison false without an exception; isUsing is then read
            // from the unsent command.
            bool result = this.getCom()?.SendCommand(command) == true;
            isUsing = command.IsUsing;
            return result;
        }
    }
}
