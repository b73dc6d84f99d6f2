/*
 * Pairs a signal code with a list of pin numbers. The constructor starts the list with one pin,
 * and more pins can be added to the same list.
 */
using System.Collections.Generic;

namespace SampleProject.Model.Monitor
{
    /// <summary>
    /// 安全信号データのクラス
    /// </summary>
    public class SafetySignal
    {
        public List<int> PinNoList { get; set; } = new List<int>();

        public SafetySignal(int pin, string code)
        {
            this.PinNoList.Add(pin);
            this.SignalCode = code;
        }

        /// <summary>
        /// 信号名
        /// </summary>
        public string SignalCode { get; set; }
    }
}
