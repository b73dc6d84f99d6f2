/*
 * Holds one I/O parameter's pin numbers together with its parameter ID, name and input flag, and
 * formats the pin numbers for messages. A parameter may cover one pin or several; the pin-limit
 * checks read the list, name and input flag.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SampleProject.Model.IOSetting {
    /// <summary>
    /// PIN番号情報
    /// </summary>
    public class PinParamInfo {
        /// <summary>
        /// Noのリスト
        /// </summary>
        public List<int> PinNoList { get; set; } = new List<int>();

        /// <summary>
        /// 単独のPIN番号情報
        /// </summary>
        /// <param name="pinNo">PIN番号</param>
        /// <param name="paramId">パラメータID</param>
        /// <param name="paramName">パラメータ名</param>
        /// <param name="isInput">入力</param>
        public PinParamInfo(int pinNo, int paramId, string paramName, bool isInput) {
            // The single-pin constructor adds to the list created by the property initializer, so
            // PinNoList always holds one entry here.
            this.PinNoList.Add(pinNo);
            this.ParamId = paramId;
            this.ParamName = paramName;
            this.IsInput = isInput;
        }

        /// <summary>
        /// 複数PIN番号情報
        /// </summary>
        /// <param name="pinNoList">PIN番号リスト</param>
        /// <param name="paramId">パラメータID</param>
        /// <param name="paramName">パラメータ名</param>
        /// <param name="isInput">入力</param>
        public PinParamInfo(List<int> pinNoList, int paramId, string paramName, bool isInput) {
            // The caller's list instance is stored in place of the initializer's, so later changes
            // to it show up here.
            this.PinNoList = pinNoList;
            this.ParamId = paramId;
            this.ParamName = paramName;
            this.IsInput = isInput;
        }

        /// <summary>パラメータID</summary>
        public int ParamId { get; set; }
        /// <summary>パラメータ名</summary>
        public string ParamName { get; set; }
        /// <summary>入力設定か</summary>
        public bool IsInput { get; set; }

        public int FirstPinNo {
            get {
                // An empty list gives 0.
                if (this.PinNoList.Count > 0) {
                    return this.PinNoList[0];
                }
                return 0;
            }
        }

        public string PinNoListStr {
            get {
                // Pins are joined with "/", for example 3 and 4 give "3/4"; an empty list gives an
                // empty string.
                var sb = new StringBuilder();
                foreach (var pin in this.PinNoList) {
                    if (sb.Length > 0) {
                        sb.Append("/");
                    }
                    sb.Append(pin);
                }
                return sb.ToString();
            }
        }

        public static string CreateSameSettingLimitErrorMessage(string pinNoList) {
            return string.Format(Properties.Resources.MsgPinError, pinNoList);
        }
    }
}
