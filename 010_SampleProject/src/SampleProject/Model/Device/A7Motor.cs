/*
 * Specializes the base Motor for a motor reached through an ICom link, handing the link and
 * parameter list to the base and answering the absolute-output query by sending a status command
 * whenever it is asked.
 */
namespace SampleProject.Model.Device
{
    using System.Collections.Generic;
    using SampleProject.Drivers;
    using Command = SampleProject.Drivers.PANATERM7.A7Command;
    using Parameter = SampleProject.Model.ParameterSettings.Parameter;

    public class A7Motor : Motor
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="com">通信する通信インスタンス</param>
        /// <param name="parameters">実機のパラメータを保持するパラメータリスト</param>
        public A7Motor(ICom com, List<Parameter> parameters)
            : base(com, parameters)
        {
        }

        /// <summary>
        /// モータが絶対値出力できる状態かどうか
        /// </summary>
        /// <value>
        /// True - モータが絶対値出力できる状態 <br/>
        /// False - モータが絶対値出力できない状態
        /// </value>
        public override bool IsForceOutput
        {
            // Each read builds and sends a fresh command, so the result is never cached.
            get
            {
                var receiveDataCount = 8;
                var portNo = 31;
                var command = new Command.ComGetCurrentStatus(portNo, receiveDataCount);
                // A null Comm makes the comparison false, and a failed send short-circuits before
                // IsAbsOutputMode is read.
                return Comm?.SendCommand(command) == true && command.IsAbsOutputMode;
            }
        }
    }
}
