/*
 * Checks whether assigning one signal to one servo amplifier pin breaks any of several rules, and
 * builds the tooltip text shown when it does. Callers fill the four public rule tables and call
 * SingleControlLimitInit with the pin, signal, contact mode, control mode and amplifier. For the
 * cross-mode checks they also call AllControlLimitInit with the signals assigned in the position,
 * speed and torque modes. Each Is... check reads that stored state without a null test and returns
 * true when a rule is broken. The Create... methods format the matching messages, most of them
 * through CreateErrorMessage.
 */
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.IOSetting {
    /// <summary>
    /// PinNo設定の禁止状況判定クラス
    /// </summary>
    public class PinLimitInfo {

        /// <summary>信号定義＝接点設定禁止リスト</summary>
        public Dictionary<string, ContactLimitTypes> ContactLimit { get; set; } = new Dictionary<string, ContactLimitTypes>();
        /// <summary>信号定義＝入力信号同士の重複禁止リスト</summary>
        public Dictionary<string, List<string>> Overlap { get; set; } = new Dictionary<string, List<string>>();
        /// <summary>信号定義＝すべての制御モードで同一割付禁止リスト</summary>
        public List<string> SameSetList { get; set; } = new List<string>();
        /// <summary>信号定義＝割付禁止PIN NOリスト</summary>
        public Dictionary<string, List<int>> AssignLimit { get; set; } = new Dictionary<string, List<int>>();
        /// <summary>接点指定（A接点/B接点禁止状況）</summary>
        private ContactLimitTypes currentContactMode;
        /// <summary>PIN番号設定への制約情報</summary>
        private PinParamInfo pinInfo;
        /// <summary>信号設定への制約情報</summary>
        private PinSignalInfo signalInfo;
        /// <summary>制御モード</summary>
        private ControlModeTypes currentControlMode = ControlModeTypes.All;
        /// <summary>制御モード　すべて接続有効の制約情報</summary>
        private List<SignalItem> allControlSignalCodes = new List<SignalItem>();
        /// <summary>対象アンプ</summary>
        private ServoAmp selectAmp;
        /// <summary>有効な制御モード</summary>
        private Common.ControlMode enableConrolMode;

        /// <summary>
        /// 単体制御モードの入力条件設定
        /// </summary>
        /// <param name="pin">PIN情報</param>
        /// <param name="signal">信号情報</param>
        /// <param name="limitType">接点設定禁止条件</param>
        /// <param name="modeType">制御モード</param>
        /// <param name="amp">モータ</param>
        /// <returns></returns>
        public bool SingleControlLimitInit(PinParamInfo pin, PinSignalInfo signal, ContactLimitTypes limitType, ControlModeTypes modeType, ServoAmp amp) {
            // Only a null signal is rejected, and it returns before any field changes, so the
            // earlier state stays in effect; a null pin or amplifier is stored as given.
            if (signal == null) {
                return false;
            }

            pinInfo = pin;
            signalInfo = signal;
            currentContactMode = limitType;
            currentControlMode = modeType;
            selectAmp = amp;
            return true;
        }

        /// <summary>
        /// 全体制御モードの入力条件設定
        /// </summary>
        /// <param name="mode">制御モード</param>
        /// <param name="posSignal">位置制御信号情報</param>
        /// <param name="spdSignal">速度制御信号情報</param>
        /// <param name="trqSignal">トルク制御信号情報</param>
        /// <returns></returns>
        public bool AllControlLimitInit(Common.ControlMode mode, SignalItem posSignal, SignalItem spdSignal, SignalItem trqSignal) {
            // All three signals are required, because the cross-mode checks compare exactly three
            // entries and read indexes 0 and 2. An early return leaves the previous mode and list
            // untouched.
            if (posSignal == null) {
                return false;
            }
            if (spdSignal == null) {
                return false;
            }
            if (trqSignal == null) {
                return false;
            }

            enableConrolMode = mode;
            // Clearing first keeps the list at exactly three entries, always in the order
            // position, speed, torque.
            allControlSignalCodes.Clear();
            allControlSignalCodes.Add(posSignal);
            allControlSignalCodes.Add(spdSignal);
            allControlSignalCodes.Add(trqSignal);

            return true;
        }

        /// <summary>
        /// POTとNOT割付可能判定（NETの時はSI5～SI7共通で相互設定禁止）
        /// </summary>
        /// <returns>
        /// true   : NGだからToolTipを出す
        /// false  : OKだからToolTip出さない
        /// </returns>
        public bool IsOverTravelInhibitLimit() {
            // With no child entry there is no display parameter to read below, so the assignment
            // is allowed.
            if (selectAmp.Childs.Count == 0) {
                return false;
            }

            // NETでなければ対象外。
            if (!SeriesInfo.Instance.IsNetworkTypeServoAmp(selectAmp.ProductNo)) {
                return false;
            }

            // An IsA6 amplifier is checked only for POT on SI6 or NOT on SI7. Any other amplifier
            // is checked for POT or NOT on any of SI5, SI6 or SI7, so NOT on SI5 is checked only
            // in the second branch.
            if (selectAmp.IsA6) {
                bool posFlag = pinInfo.ParamName.Equals("SI6") && signalInfo.SignalCode.Equals("POT");
                bool negFlag = pinInfo.ParamName.Equals("SI7") && signalInfo.SignalCode.Equals("NOT");
                if (!posFlag && !negFlag) {
                    return false;
                }
            } else {
                if (new[] { "SI5", "SI6", "SI7" }.Contains(pinInfo.ParamName) == false) {
                    return false;
                }
                if (new[] { "POT", "NOT" }.Contains(signalInfo.SignalCode) == false) {
                    return false;
                }
            }

            // posCommandが入力不可のときは割付・相互設定可
            var dispParam = selectAmp.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == 5 && p.No == 4);
            // The parameter is looked up in the first child by assortment 5 and number 4. A value
            // of 1 allows the assignment; any other value reports the rule as broken.
            if (dispParam.Value == 1) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 対応制御モードの入力条件設定
        /// </summary>
        /// <returns>
        /// true : NGだからツールチップを出す
        /// false: OKだからツールチップを出さない
        /// </returns>
        public bool IsUnknownControlType() {
            bool check = false;
            // Position and both full-close modes share the position flag. Any other mode,
            // including All (the field's initial value), leaves check false. In that case the
            // signal is reported as not allowed, even if it is enabled for every mode.
            switch (currentControlMode) {
                case ControlModeTypes.Position:
                case ControlModeTypes.FullClose:
                case ControlModeTypes.FullClosePressure:
                    check = signalInfo.IsEnablePosition;
                    break;
                case ControlModeTypes.Speed:
                    check = signalInfo.IsEnableSpeed;
                    break;
                case ControlModeTypes.Torque:
                    check = signalInfo.IsEnableTorque;
                    break;
            }

            if (!check) {
                return true;
            }

            // 割付条件OKなので、ツールチップ非表示
            return false;
        }

        /// <summary>
        /// PINNoへの信号割付禁止判定
        /// </summary>
        /// <returns>
        /// true:  NGだからToolTipを出す
        /// false：OKだからToolTip出さない
        /// </returns>
        public bool IsPinSignalAllocationLimit() {
            // A signal with no AssignLimit entry is unrestricted. Otherwise the check passes as
            // soon as any of this pin's numbers is in the listed numbers. Example: an entry of 5
            // and 6 passes for pins 3 and 6, but returns true for pins 3 and 4.
            if (AssignLimit.TryGetValue(signalInfo.SignalCode, out List<int> pinNoList) == false) {
                return false;
            }

            foreach (int pinno in pinInfo.PinNoList) {
                if (pinNoList.Contains(pinno)) {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// A接点/B接点設定の禁止チェック
        /// </summary>
        /// <returns>
        /// true : NGだからToolTipを出す
        /// false: OKだからToolTipを出さない
        /// </returns>
        public bool IsContactOnlySettingLimit() {
            // 出力端子はここでは考慮しない
            if (pinInfo.IsInput == false) {
                return false;
            }

            // A missing entry or None means either contact type is accepted. Otherwise the table's
            // contact type must equal currentContactMode. Example: OnlyB in the table passes only
            // when the current mode is also OnlyB.
            if (!ContactLimit.TryGetValue(signalInfo.SignalCode, out ContactLimitTypes chkValue)) {
                return false;
            }

            if (chkValue == ContactLimitTypes.None) {
                return false;
            }

            if (chkValue == currentContactMode) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 入力信号同士の相互設定禁止
        /// </summary>
        /// <param name="itemSignalCode">チェック相手の信号ラベル</param>
        /// <returns>
        /// true : NGだからToolTipを出す
        /// false: OKだからToolTip出さない
        /// </returns>
        public bool IsDifferentSignalSettingLimit(string itemSignalCode) {
            // Only this signal's own key is looked up, so a pair is caught from the other side
            // only if the table lists it both ways. A null list counts as no rule.
            if (Overlap.TryGetValue(signalInfo.SignalCode, out List<string> codelists) == false) {
                return false;
            }

            if (codelists == null) {
                return false;
            }

            return codelists.Contains(itemSignalCode);
        }

        /// <summary>
        /// 任意接続専用信号を同一信号の複数割り付け禁止
        /// </summary>
        /// <param name="itemSignalCode">リストビュー上の信号コード</param>
        /// <returns>
        /// true : NGだからツールチップを出す
        /// false: OKだからTooltipを出さない
        /// </returns>
        public bool IsSignalToMultiPinSettingLimit(string itemSignalCode) {
            // 空白は除外
            if (signalInfo.SignalCode.Equals("NONE")) {
                return false;
            }

            // A出力信号は除外
            if (signalInfo.IsAOutput) {
                return false;
            }

            // Once NONE and IsAOutput signals are set aside, the rule is broken exactly when the
            // compared list item already carries this signal's code.
            return signalInfo.SignalCode.Equals(itemSignalCode);
        }

        /// <summary>
        /// POT/NOT/HOME/EXT1/EXT2/EXT3の割付の同一設定禁止（NETの時SI5～SI7共通）
        /// </summary>
        /// <param name="errorSignalName">エラーになっている信号の表示名</param>
        /// <returns>
        /// true : NGだからツールチップを出す
        /// false: OKだからツールチップを出さない
        /// </returns>
        public bool IsLacthPinSignalAllControlSameSettingLimit(out string errorSignalName) {
            errorSignalName = string.Empty;

            // Needs both Init calls: the amplifier and pin come from SingleControlLimitInit, the
            // three per-mode signals from AllControlLimitInit. Only network-type amplifiers and
            // SI5 to SI7 are checked.
            if (!SeriesInfo.Instance.IsNetworkTypeServoAmp(selectAmp.ProductNo)) {
                return false;
            }

            if (!(new[] { "SI5", "SI6", "SI7" }.Contains(pinInfo.ParamName))) {
                return false;
            }

            // ラッチ信号
            string[] latchSignalCodes = new string[] {
                "HOME", "POT", "NOT", "EXT1", "EXT2", "EXT3"
            };

            // A latch signal assigned in any mode must be assigned in all three. Example: HOME,
            // HOME, NONE finds HOME and has 2 distinct codes, so it returns true with HOME's
            // label; HOME in all three has 1 distinct code and passes.
            var findItem = allControlSignalCodes.FirstOrDefault(code => latchSignalCodes.Contains(code.SignalCode));

            // ラッチ信号ではない
            if (findItem == null) {
                return false;
            }

            if (allControlSignalCodes.Select(x => x.SignalCode).Distinct().Count() == 1) {
                // すべて同一の信号なのでラッチ信号は正常
                return false;
            }

            errorSignalName = findItem.Label;
            return true;
        }

        /// <summary>
        /// 接点の同一設定禁止判定
        /// </summary>
        /// <param name="posContact">位置制御の接点</param>
        /// <param name="spdContact">速度制御の接点</param>
        /// <param name="trqContact">クローズ位置制御／クローズ位置押付制御／トルク制御の接点</param>
        /// <param name="errorSignalName">エラーになっている信号の表示名</param>
        /// <returns>
        /// true : NGだからToolTipを出す
        /// false: OKだからToolTipを出さない
        /// </returns>
        public bool IsContactAllControlSameSettingLimit(ContactLimitTypes posContact, ContactLimitTypes spdContact, ContactLimitTypes trqContact, out string errorSignalName) {
            errorSignalName = string.Empty;

            // The counts of entries equal to the position code and to the torque code show which
            // modes share a signal. 3 means all three are equal; 2 and 2 means position equals
            // torque; 2 and 1 means position equals speed. 1 and 2 means speed equals torque, and
            // 1 and 1 means all differ. These cases cover every combination, so a true result
            // always sets a label.
            string posCode = allControlSignalCodes[0].SignalCode;
            string trqCode = allControlSignalCodes[2].SignalCode;
            string posLabel = allControlSignalCodes[0].Label;
            string trqLabel = allControlSignalCodes[2].Label;

            // 信号Noの数を取得
            int posCount = allControlSignalCodes.Select(x => x.SignalCode).Where(x => x.Equals(posCode)).Count();
            int trqCount = allControlSignalCodes.Select(x => x.SignalCode).Where(x => x.Equals(trqCode)).Count();

            // 位置、トルク有効信号割り付けがなしの場合
            if (posCount == 1 && trqCount == 1) {
                return false;
            }

            // Only the contacts of the modes that share the signal must match. Example: codes A,
            // B, A give 2 and 2, so posContact and trqContact are compared and the speed contact
            // may differ.
            bool allEnable = posCount == 3;
            bool posAndSpdEnable = posCount == 2 && trqCount == 2;
            bool posEnable = posCount == 2 && trqCount == 1;
            bool spdEnable = posCount == 1 && trqCount == 2;

            if (allEnable) {
                if (posContact == spdContact && spdContact == trqContact) {
                    return false;
                }
                errorSignalName = posLabel;

            } else if (posAndSpdEnable) {
                if (posContact == trqContact) {
                    return false;
                }
                errorSignalName = posLabel;
            } else if (posEnable) {
                if (posContact == spdContact) {
                    return false;
                }
                errorSignalName = posLabel;

            } else if (spdEnable) {
                if (spdContact == trqContact) {
                    return false;
                }
                // Position is the odd one out here, so the label reported is that of the signal
                // shared by speed and torque.
                errorSignalName = trqLabel;
            }

            return true;
        }

        /// <summary>
        /// 同一割付禁止信号判定
        /// </summary>
        public bool IsSignalAllControlSameSettingLimit(out string errorSignalName) {
            errorSignalName = string.Empty;

            // If all three modes hold the same signal, nothing is reported. Otherwise the first
            // entry, in position, speed, torque order, whose code is in SameSetList is reported.
            // Example: POT, NONE, NONE with POT listed returns true with POT's label.
            if (allControlSignalCodes.Select(x => x.SignalCode).Distinct().Count() == 1) {
                // 割り付けてある信号が同一
                return false;
            }

            foreach (var code in allControlSignalCodes) {
                if (SameSetList.Contains(code.SignalCode) == false) {
                    continue;
                }

                errorSignalName = code.Label;
                return true;
            }

            return false;
        }

        public string CreateErrorMessage(string pinNoList, ControlModeTypes mode, string errorContent) {
            // The result is "PIN No." with the pins, the mode name in brackets, a newline, the
            // content and a final newline. Example: pins 3/4 in Speed mode put the speed-mode text
            // in the brackets. All and any unlisted mode put the NoData font icon there instead.
            string appendMsg = "[";
            switch (mode) {
                case ControlModeTypes.Position:
                    appendMsg += Properties.Resources.ControlModePosition;
                    break;
                case ControlModeTypes.Speed:
                    appendMsg += Properties.Resources.ControlModeSpeed;
                    break;
                case ControlModeTypes.Torque:
                    appendMsg += Properties.Resources.ControlModeTorque;
                    break;
                case ControlModeTypes.FullClose:
                    appendMsg += Properties.Resources.ControlModeFullClose;
                    break;
                case ControlModeTypes.FullClosePressure:
                    appendMsg += Properties.Resources.ControlModeFullClosePressure;
                    break;
                case ControlModeTypes.All:
                default:
                    appendMsg += Properties.FontIcon.NoData;
                    break;
            }
            appendMsg += "]";

            return "PIN No." + pinNoList + appendMsg + "\n" + errorContent + "\n";
        }

        /// <summary>
        /// 割付禁止の入力条件設定
        /// </summary>
        /// <param name="code">信号コード</param>
        /// <param name="codeName">信号名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <param name="mode">現在の制御モード</param>
        /// <returns></returns>
        public string CreateAssignErrorMessage(string code, string codeName, string pinNoList, ControlModeTypes mode) {
            // The indexer throws KeyNotFoundException for a code without an AssignLimit entry. The
            // code is present whenever IsPinSignalAllocationLimit returned true. The listed pins
            // are joined with commas, so 5 and 6 become 5,6.
            string pinNos = string.Join(",", AssignLimit[code]);

            return CreateErrorMessage(pinNoList, mode, string.Format(Properties.Resources.MsgPinSettingOnly, codeName, pinNos));
        }

        /// <summary>
        /// A接点/B接点禁止の入力条件設定
        /// </summary>
        /// <param name="code">信号コード</param>
        /// <param name="codeName">信号名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <param name="mode">現在の制御モード</param>
        /// <returns></returns>
        public string CreateContactLimit(string code, string codeName, string pinNoList, ControlModeTypes mode) {
            string contactName = Properties.Resources.AContact;
            // The same indexer rule holds for ContactLimit. Only OnlyB selects the B-contact name;
            // any other value, None included, gives the A-contact name.
            if (ContactLimit[code] == ContactLimitTypes.OnlyB) {
                contactName = Properties.Resources.BContact;
            }

            return CreateErrorMessage(pinNoList, mode, string.Format(Properties.Resources.MsgContactMethod, codeName, contactName));
        }

        /// <summary>
        /// 相互設定禁止の入力条件設定
        /// </summary>
        /// <param name="codeName">信号の名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <param name="overlapCode">PIN No に割り付けられている信号コード</param>
        /// <param name="mode">現在の制御モード</param>
        /// <returns></returns>
        public string CreateOverlapErrorMessage(string codeName, string pinNoList, string overlapCode, ControlModeTypes mode) {
            return CreateErrorMessage(pinNoList, mode, string.Format(Properties.Resources.MsgPinErrorExists, codeName, overlapCode));
        }

        /// <summary>
        /// 任意接続専用信号を同一信号の複数割り付け禁止
        /// </summary>
        /// <param name="codeName">信号の名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <param name="mode">現在の制御モード</param>
        /// <returns></returns>
        public string CreateSignalToMultiPinSettingErrorMessage(string codeName, string pinNoList, ControlModeTypes mode) {
            return CreateErrorMessage(pinNoList, mode, string.Format(Properties.Resources.MsgPinErrorExistsOnly, codeName));
        }

        /// <summary>
        /// ラッチ信号の全制御モード同一設定禁止
        /// </summary>
        /// <param name="codeName">信号名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <returns></returns>
        public string CreatePinSameSetErrorMessage(string codeName, string pinNoList) {
            // pinNoList goes both into the header and into the first format argument, and the
            // fixed mode All puts the NoData icon in the header.
            return CreateErrorMessage(pinNoList, ControlModeTypes.All, string.Format(Properties.Resources.MsgPinErrorAllControlModes, pinNoList, codeName));
        }

        /// <summary>
        /// 信号の全制御モード同一設定禁止
        /// </summary>
        /// <param name="codeName">信号名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <returns></returns>
        public string CreateSameSetErrorMessage(string codeName, string pinNoList) {
            return CreateErrorMessage(pinNoList, ControlModeTypes.All, string.Format(Properties.Resources.MsgAllocation, codeName));
        }

        /// <summary>
        /// 接点の同一設定禁止
        /// </summary>
        /// <param name="codeName">信号名称</param>
        /// <param name="pinNoList">PIN No</param>
        /// <returns></returns>
        public string CreateSameContactErrorMessage(string codeName, string pinNoList) {
            return CreateErrorMessage(pinNoList, ControlModeTypes.All, string.Format(Properties.Resources.MsgUnificationRequest, codeName));
        }

        public string CreateIncompatibleErrorMessage(string  paramName) {
            // Unlike the other builders, this returns only the formatted text, with no PIN header
            // and no trailing newline.
            return String.Format(Properties.Resources.MsgProblemWithSettings, paramName);
        }
    }
}
