/*
 * Presents one I/O pin parameter as three selectable function signals, one each for position,
 * speed and torque control modes, each with an A or B contact, and packs them into bytes 0, 1 and
 * 2 of the parameter value. The constructor builds the per-mode pulldowns from the signal catalog,
 * keeping only signals of the right direction that may use at least one of this parameter's
 * physical pins, then decodes the current value into selections. Each selection setter writes the
 * packed value back and then validates: first per mode against a shared limit object and the
 * sibling pins of the same direction, then across modes, then a one-level re-check of every
 * sibling. Errors build up as newline-joined text and per-mode flags, and subscribers are notified
 * through UpdatePinAssignPageEvent after each check.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types;
using SampleProject.Types.Enums;
using System.Collections.ObjectModel;
using System.Windows.Threading;
using SampleProject.Model.Linear;


namespace SampleProject.ViewModel.IOSetting
{
    public class PinSettingItem2 : ViewModelBase
    {
        #region 非公開変数定義
        /// <summary>
        /// Describes this parameter: its direction, id, name and the physical pin numbers it
        /// covers.
        /// </summary>
        private readonly PinParamInfo pinParamInfo;
        private readonly ServoAmp amp;
        private readonly string productNo;
        /// <summary>
        /// Current selection per mode; null when no pulldown entry matched the loaded value.
        /// </summary>
        private SignalItem positionSignal;
        private SignalItem speedSignal;
        private SignalItem torqueSignal;
        /// <summary>
        /// Contact per mode: OnlyA packs the item's ValueA byte and OnlyB its ValueB byte; stays
        /// OnlyA until SetInitValue finds a ValueB match.
        /// </summary>
        private ContactLimitTypes positionContact = ContactLimitTypes.OnlyA;
        private ContactLimitTypes speedContact = ContactLimitTypes.OnlyA;
        private ContactLimitTypes torqueContact = ContactLimitTypes.OnlyA;
        private bool isPositionSignalError;
        private bool isSpeedSignalError;
        private bool isTorqueSignalError;
        private Parameter ioParameter;
        /// <summary>
        /// Sibling collections of the page, used for overlap checks and the re-check cascade; they
        /// may include this item, which is why the overlap checks filter by ParameterId.
        /// </summary>
        private ObservableCollection<PinSettingItem2> inputPins;
        private ObservableCollection<PinSettingItem2> outputPins;
        /// <summary>
        /// Built up by AddErrorMessage and cleared at the start of CheckError, both through the
        /// field rather than the property.
        /// </summary>
        private string errorMessage = string.Empty;
        #endregion

        #region Property
        /// <summary>
        /// Pin numbers joined with "/", e.g. PinNoList {3, 4} gives "3/4"; an empty list gives an
        /// empty string.
        /// </summary>
        public string PinNo { get; private set; } = string.Empty;

        /// <summary>
        /// One SignalItem instance may sit in this list and in the speed and torque lists at once,
        /// so a Label change made through one list shows in the others.
        /// </summary>
        public ObservableCollection<SignalItem> PositionSignalItems { get; private set; } = new ObservableCollection<SignalItem>();

        public ObservableCollection<SignalItem> SpeedSignalItems { get; private set; } = new ObservableCollection<SignalItem>();

        public ObservableCollection<SignalItem> TorqueSignalItems { get; private set; } = new ObservableCollection<SignalItem>();

        public delegate void UpdatePinAssignPageEventHandler(object sender);

        /// <summary>
        /// Invoked at the end of every CheckError with this item as sender; being a plain delegate
        /// property, assigning it replaces any earlier handler.
        /// </summary>
        public UpdatePinAssignPageEventHandler UpdatePinAssignPageEvent { get; set; }

        public bool IsInput
        {
            get { return pinParamInfo.IsInput; }
        }

        /// <summary>
        /// Decides which of the three modes are in use: a disabled mode's byte is forced to 0 on
        /// load and its per-mode check is skipped.
        /// </summary>
        private ControlMode controlMode;

        /// <summary>
        /// Lets CheckErrorForSingleMode leave this pin out of the sibling comparisons.
        /// </summary>
        public int ParameterId
        {
            get { return this.pinParamInfo.ParamId; }
        }

        /// <summary>
        /// Shared rule evaluator; its Is...Limit queries take no signal arguments, so they answer
        /// for whatever the preceding ...LimitInit call was given, and that Init must run first.
        /// </summary>
        private PinLimitInfo pinLimit;

        /// <summary>
        /// Catalog of function signals with their A and B byte values, direction and the modes each
        /// is valid in.
        /// </summary>
        private List<PinSignalInfo> pinSignalInfoList;


        #region PositionSignal
        public SignalItem PositionSignal
        {
            get { return positionSignal; }
            // Each change repacks the parameter value, notifies, then re-validates this pin and,
            // through the cascade in CheckAllControlModeError, all siblings of the same direction.
            set
            {
                positionSignal = value;
                CalcSettingValue();
                OnPropertyChanged(() => this.PositionSignal);
                CheckError(); // エラーチェック(全制御モードチェック含む)
            }
        }
        #endregion

        #region SpeedSignal
        public SignalItem SpeedSignal
        {
            get { return speedSignal; }
            set
            {
                speedSignal = value;
                CalcSettingValue();
                OnPropertyChanged(() => this.SpeedSignal);
                CheckError(); // エラーチェック(全制御モードチェック含む)
            }
        }
        #endregion

        #region TorqueSignal
        public SignalItem TorqueSignal
        {
            get { return torqueSignal; }
            set
            {
                torqueSignal = value;
                CalcSettingValue();
                OnPropertyChanged(() => this.TorqueSignal);
                CheckError(); // エラーチェック(全制御モードチェック含む)
            }
        }
        #endregion

        #region PositionContact
        public ContactLimitTypes PositionContact
        {
            get { return positionContact; }
            // Switching contact changes which of the item's two bytes is packed, so the parameter
            // value changes even though the signal stays the same.
            set
            {
                positionContact = value;
                CalcSettingValue();
                OnPropertyChanged(() => this.PositionContact);
                CheckError(); // エラーチェック(全制御モードチェック含む)
            }
        }
        #endregion

        #region SpeedContact
        public ContactLimitTypes SpeedContact
        {
            get { return speedContact; }
            set
            {
                speedContact = value;
                CalcSettingValue();
                OnPropertyChanged(() => this.SpeedContact);
                CheckError(); // エラーチェック(全制御モードチェック含む)
            }
        }
        #endregion

        #region TorqueContact
        public ContactLimitTypes TorqueContact
        {
            get { return torqueContact; }
            set
            {
                torqueContact = value;
                CalcSettingValue();
                OnPropertyChanged(() => this.TorqueContact);
                CheckError(); // エラーチェック(全制御モードチェック含む)
            }
        }
        #endregion

        #region IsPositionSignalError
        public bool IsPositionSignalError
        {
            get { return isPositionSignalError; }
            // Assigned by CheckEachControlModeError and forced true by any failed cross-mode
            // check.
            set
            {
                isPositionSignalError = value;
                OnPropertyChanged(() => this.IsPositionSignalError);
            }
        }
        #endregion

        #region IsSpeedSignalError
        public bool IsSpeedSignalError
        {
            get { return isSpeedSignalError; }
            set
            {
                isSpeedSignalError = value;
                OnPropertyChanged(() => this.IsSpeedSignalError);
            }
        }
        #endregion

        #region IsTorqueSignalError
        public bool IsTorqueSignalError
        {
            get { return isTorqueSignalError; }
            set
            {
                isTorqueSignalError = value;
                OnPropertyChanged(() => this.IsTorqueSignalError);
            }
        }
        #endregion

        /// <summary>
        /// These gate both the per-mode checks and whether a missing selection blocks
        /// CalcSettingValue.
        /// </summary>
        public bool IsEnablePosition
        {
            get { return this.controlMode.IsEnablePosition; }
        }

        public bool IsEnableSpeed
        {
            get { return this.controlMode.IsEnableSpeed; }
        }

        public bool IsEnableTorque
        {
            get { return this.controlMode.IsEnableTorque; }
        }

        public string ErrorMessage
        {
            get
            {
                return errorMessage;
            }
            // Setting replaces the whole text; AddErrorMessage and CheckError write the backing
            // field directly instead.
            set
            {
                errorMessage = value;
                OnPropertyChanged(() => this.ErrorMessage);
            }
        }

        #endregion

        #region ctor
        /// <summary>
        /// Pulldowns must exist before SetInitValue matches the parameter bytes against them, and
        /// CheckError needs both; with needErrorCheck false the flags stay false and the message
        /// empty until the first change.
        /// </summary>
        public PinSettingItem2(ServoAmp amp, Parameter parameter, bool needErrorCheck, ObservableCollection<PinSettingItem2> inputPins, ObservableCollection<PinSettingItem2> outputPins, ControlMode controlMode, PinParamInfo pinParamInfo, PinLimitInfo pinLimit, List<PinSignalInfo> pinSignalInfoList)
        {
            this.ioParameter = parameter;
            this.amp = amp;
            this.productNo = amp.ProductNo;
            this.controlMode = controlMode;
            this.pinParamInfo = pinParamInfo;
            this.pinLimit = pinLimit;
            this.pinSignalInfoList = pinSignalInfoList;

            this.inputPins = inputPins;
            this.outputPins = outputPins;

            StringBuilder builder = new StringBuilder();
            foreach (int pinNo in this.pinParamInfo.PinNoList)
            {
                if (builder.Length != 0)
                {
                    builder.Append("/");
                }
                builder.Append(pinNo);
            }
            this.PinNo = builder.ToString();

            CreateSignalPulldown();
            SetInitValue();

            if (needErrorCheck)
            {
                CheckError();
            }
        }
        #endregion

        #region CheckErrorMethod

        /// <summary>
        /// Returns the catalog entry for the byte this pin currently packs for the mode; the
        /// full-closed variants share the position slot. A null selection gives -1, which the byte
        /// cast turns into 0xFF in the default unchecked context, the same byte an unlisted mode
        /// keeps; Find then returns null unless some entry carries that byte.
        /// </summary>
        public PinSignalInfo GetPinSignalInfo(ControlModeTypes mode)
        {
            byte pinSignalValue = (byte)0xFF;

            switch (mode)
            {
                case ControlModeTypes.Position:
                case ControlModeTypes.FullClose:
                case ControlModeTypes.FullClosePressure:
                    pinSignalValue = (byte)GetSignalSettingValue(positionSignal, PositionContact);
                    break;
                case ControlModeTypes.Speed:
                    pinSignalValue = (byte)GetSignalSettingValue(speedSignal, speedContact);
                    break;
                case ControlModeTypes.Torque:
                    pinSignalValue = (byte)GetSignalSettingValue(torqueSignal, torqueContact);
                    break;
                default:
                    break;
            }

            return GetPinSignalInfoByInputValue(pinSignalValue, this.pinParamInfo.IsInput);
        }

        /// <summary>
        /// Per-mode checks run before cross-mode checks because the cross-mode checks only force
        /// flags true and append text; in the other order the per-mode pass would overwrite those
        /// flags.
        /// </summary>
        public void CheckError(bool isLinkageMode = false)
        {
            this.errorMessage = string.Empty;

            // 位置／速度／トルクモードで個別にチェック
            this.CheckEachControlModeError();

            // 全モードでチェック
            this.CheckAllControlModeError(isLinkageMode);

            // The event fires whether or not an error was found, so handlers must read the flags
            // and message to learn the outcome.
            if (this.UpdatePinAssignPageEvent != null)
            {
                this.UpdatePinAssignPageEvent.Invoke(this);
            }
        }

        /// <summary>
        /// A disabled mode is never flagged here; each enabled mode's result comes from
        /// CheckErrorForSingleMode, which also appends its messages.
        /// </summary>
        public void CheckEachControlModeError()
        {
            this.IsPositionSignalError = this.IsEnablePosition ? this.CheckErrorForSingleMode(this.positionSignal, this.positionContact, ControlModeTypes.Position) : false;
            this.IsSpeedSignalError = this.IsEnableSpeed ? this.CheckErrorForSingleMode(this.speedSignal, this.speedContact, ControlModeTypes.Speed) : false;
            this.IsTorqueSignalError = this.IsEnableTorque ? this.CheckErrorForSingleMode(this.torqueSignal, this.torqueContact, ControlModeTypes.Torque) : false;
        }

        /// <summary>
        /// When AllControlLimitInit returns false, both the cross-mode checks and the sibling
        /// re-check are skipped.
        /// </summary>
        public void CheckAllControlModeError(bool isLinkageMode)
        {
            // 全制御モード制限の初期化が正しく行われているか確認
            if (!this.pinLimit.AllControlLimitInit(this.controlMode, this.positionSignal, this.speedSignal, this.torqueSignal))
            {
                return;
            }

            // ラッチピン信号(INx_LATCH)が位置／速度／トルクの３制御モードで同じ設定になっているかチェック
            string latchSignalName;
            // The latch finding takes precedence: the generic same-signal check runs only when the
            // latch check does not fire.
            if (this.pinLimit.IsLacthPinSignalAllControlSameSettingLimit(out latchSignalName))
            {
                this.IsPositionSignalError = true;
                this.IsSpeedSignalError = true;
                this.IsTorqueSignalError = true;
                this.AddErrorMessage(this.pinLimit.CreatePinSameSetErrorMessage(latchSignalName, this.pinParamInfo.PinNoListStr));
            }
            else
            {
                // 機能信号が位置／速度／トルクモードで同じ機能になっているかチェック
                string signalCode;
                if (this.pinLimit.IsSignalAllControlSameSettingLimit(out signalCode))
                {
                    this.IsPositionSignalError = true;
                    this.IsSpeedSignalError = true;
                    this.IsTorqueSignalError = true;
                    this.AddErrorMessage(this.pinLimit.CreateSameSetErrorMessage(signalCode, this.pinParamInfo.PinNoListStr));
                }
            }

            // 機能の有効値が位置／速度／トルクモードで同じ機能になっているかチェック
            string contactSettingName;
            // The contact comparison runs regardless of the signal checks above, so a pin can
            // collect both a signal message and a contact message.
            if (this.pinLimit.IsContactAllControlSameSettingLimit(this.PositionContact, this.SpeedContact, this.TorqueContact, out contactSettingName))
            {
                this.IsPositionSignalError = true;
                this.IsSpeedSignalError = true;
                this.IsTorqueSignalError = true;
                this.AddErrorMessage(this.pinLimit.CreateSameContactErrorMessage(contactSettingName, this.pinParamInfo.PinNoListStr));
            }

            // 連動モードには入力情報が存在しないので未チェック
            if (!isLinkageMode)
            {
                // The empty collection created here is always replaced by one of the sibling
                // lists.
                var pins = new ObservableCollection<PinSettingItem2>();
                if (this.IsInput)
                {
                    pins = this.inputPins;
                }
                else
                {
                    pins = this.outputPins;
                }
                // Re-checks every pin of the same direction with true, so those calls skip this
                // loop and the cascade goes only one level deep; when this item is in the list,
                // that inner call rebuilds its own message and flags from scratch.
                foreach (var pin in pins)
                {
                    pin.CheckError(true);
                }
            }
        }

        /// <summary>
        /// Overrides the display labels of pulldown entries whose SignalCode appears in the list;
        /// codes with no entry are ignored, and a null or empty list changes nothing.
        /// </summary>
        public void UpdateLinearSignalItems(List<MotorTypeSignals> linearSignals)
        {
            if (linearSignals == null || linearSignals.Count == 0)
            {
                return;
            }

            foreach (var linearItem in linearSignals)
            {
                var positionSignalItem = this.PositionSignalItems.FirstOrDefault(x => x.SignalCode == linearItem.SignalCode);
                if (positionSignalItem != null)
                {
                    positionSignalItem.Label = linearItem.SignalName;
                    // Notifies the collection property so bindings re-read the entries after a
                    // label change.
                    OnPropertyChanged(() => PositionSignalItems);
                }

                var speedSignalItem = this.SpeedSignalItems.FirstOrDefault(x => x.SignalCode == linearItem.SignalCode);
                if (speedSignalItem != null)
                {
                    speedSignalItem.Label = linearItem.SignalName;
                    OnPropertyChanged(() => SpeedSignalItems);
                }

                var torqueSignalItem = this.TorqueSignalItems.FirstOrDefault(x => x.SignalCode == linearItem.SignalCode);
                if (torqueSignalItem != null)
                {
                    torqueSignalItem.Label = linearItem.SignalName;
                    OnPropertyChanged(() => TorqueSignalItems);
                }
            }
        }
        #endregion

        #region privateメソッド
        /// <summary>
        /// Returns true at once when the pin cannot be evaluated (no selection, unlisted byte or
        /// failed init), each time with the incompatible message; otherwise it runs every remaining
        /// check and collects all messages instead of stopping at the first.
        /// </summary>
        private bool CheckErrorForSingleMode(SignalItem item, ContactLimitTypes clType, ControlModeTypes ctrlType)
        {
            bool isError = false;
            if (item == null)
            {
                AddErrorMessage(this.pinLimit.CreateIncompatibleErrorMessage(this.pinParamInfo.ParamName));
                return true;
            }

            // The lookup uses ValueA whatever the contact, so it identifies the signal rather than
            // the packed byte.
            PinSignalInfo info = GetPinSignalInfoByInputValue(item.ValueA,this.pinParamInfo.IsInput);
            if (info == null)
            {
                AddErrorMessage(this.pinLimit.CreateIncompatibleErrorMessage(this.pinParamInfo.ParamName));
                return true;
            }

            // 単一制御モードでのエラーをチェックできるかを確認
            if (!this.pinLimit.SingleControlLimitInit(this.pinParamInfo, info, clType, ctrlType, this.amp))
            {
                isError = true;
                AddErrorMessage(this.pinLimit.CreateIncompatibleErrorMessage(this.pinParamInfo.ParamName));
                return true;
            }

            // 駆動禁止入力(POT)チェック
            if (this.pinLimit.IsOverTravelInhibitLimit())
            {
                isError = true;
                AddErrorMessage(this.pinLimit.CreateErrorMessage(this.pinParamInfo.PinNoListStr, ctrlType, string.Format(Properties.Resources.MsgErrorPinAssignDriveProhibitionInputSetting, info.SignalName)));
            }

            // 不明な制御モードの場合はエラー
            if (this.pinLimit.IsUnknownControlType())
            {
                isError = true;
                AddErrorMessage(this.pinLimit.CreateIncompatibleErrorMessage(this.pinParamInfo.ParamName));
            }

            // ピン信号の割付制限チェック
            if (this.pinLimit.IsPinSignalAllocationLimit())
            {
                isError = true;
                AddErrorMessage(this.pinLimit.CreateAssignErrorMessage(info.SignalCode, info.SignalName, this.pinParamInfo.PinNoListStr, ctrlType));
            }

            // 機能信号の接点制限チェック
            if (this.pinLimit.IsContactOnlySettingLimit())
            {
                isError = true;
                AddErrorMessage(this.pinLimit.CreateContactLimit(info.SignalCode, info.SignalName, this.pinParamInfo.PinNoListStr, ctrlType));
            }

            // 入力信号の重複設定をチェック（重複してはいけない入力信号）
            var otherItems = this.IsInput ? this.inputPins.Where(x => x.ParameterId != this.ParameterId) : this.outputPins.Where(x => x.ParameterId != this.ParameterId);
            foreach (var otherItem in otherItems)
            {
                var otherInfo = otherItem.GetPinSignalInfo(ctrlType);
                // A sibling whose selection is missing or whose byte is not in the catalog yields
                // null and is skipped.
                if (otherInfo == null)
                {
                    continue;
                }
                if (this.pinLimit.IsDifferentSignalSettingLimit(otherInfo.SignalCode))
                {
                    isError = true;
                    AddErrorMessage(this.pinLimit.CreateOverlapErrorMessage(info.SignalName, this.pinParamInfo.PinNoListStr, otherInfo.SignalName, ctrlType));
                }
            }

            // 1機能信号を複数ピンに設定していないかチェック
            foreach (var otherItem in otherItems)
            {
                var otherInfo = otherItem.GetPinSignalInfo(ctrlType);
                if (otherInfo == null)
                {
                    continue;
                }
                if (this.pinLimit.IsSignalToMultiPinSettingLimit(otherInfo.SignalCode))
                {
                    isError = true;
                    AddErrorMessage(this.pinLimit.CreateSignalToMultiPinSettingErrorMessage(info.SignalName, this.pinParamInfo.PinNoListStr, ctrlType));
                }
            }

            return isError;
        }

        /// <summary>
        /// A direction mismatch drops a signal entirely; a signal with an assignment limit survives
        /// only if at least one of this parameter's pins is in its allowed set, e.g. allowed {5, 6}
        /// with pins {6, 7} keeps it.
        /// </summary>
        private void CreateSignalPulldown()
        {
            foreach (var pinSignalInfo in this.pinSignalInfoList)
            {
                // パラメータに対応していない入出力（入力パラメータに出力の機能信号を割り当てる等）
                if (pinParamInfo.IsInput != pinSignalInfo.IsInput)
                {
                    continue;
                }

                // The same instance goes into each mode list the signal supports.
                var signalItem = new SignalItem() { ValueA = pinSignalInfo.ValueA, ValueB = pinSignalInfo.ValueB, Label = pinSignalInfo.SignalName, SignalCode = pinSignalInfo.SignalCode };
                // 割り付け可能な物理ピンが限定されている機能信号
                if (this.pinLimit.AssignLimit.ContainsKey(pinSignalInfo.SignalCode))
                {
                    // 割り付け可能なピン番号に含まれないピンのときは追加しない
                    bool isAssignAllowed = false;
                    foreach (int no in pinParamInfo.PinNoList)
                    {
                        if (this.pinLimit.AssignLimit[pinSignalInfo.SignalCode].Contains(no))
                        {
                            isAssignAllowed = true;
                            break;
                        }
                    }
                    if (!isAssignAllowed)
                    {
                        continue;
                    }
                }

                if (pinSignalInfo.IsEnablePosition)
                {
                    PositionSignalItems.Add(signalItem);
                }
                if (pinSignalInfo.IsEnableSpeed)
                {
                    SpeedSignalItems.Add(signalItem);
                }
                if (pinSignalInfo.IsEnableTorque)
                {
                    TorqueSignalItems.Add(signalItem);
                }
            }
        }

        /// <summary>
        /// Splits the parameter into three bytes, byte i for mode i, e.g. 0x030201 gives position
        /// 0x01, speed 0x02 and torque 0x03. Selections go into the fields, not the properties, so
        /// loading neither repacks the value nor triggers validation.
        /// </summary>
        private void SetInitValue()
        {
            long value = ioParameter.Value;
            byte[] vals = new byte[3]; // 0:位置 1:速度 2:トルク
            for (int i = 0; i < vals.Length; i++)
            {
                vals[i] = (byte)(value >> (i * 8));
                var items = new ObservableCollection<SignalItem>();
                switch (i)
                {
                    case 0:
                        items = this.PositionSignalItems;
                        // A disabled mode is matched against 0 instead of its stored byte.
                        if (!IsEnablePosition)
                        {
                            vals[i] = 0;
                        }
                        break;
                    case 1:
                        items = this.SpeedSignalItems;
                        if (!IsEnableSpeed)
                        {
                            vals[i] = 0;
                        }
                        break;
                    case 2:
                        items = this.TorqueSignalItems;
                        if (!IsEnableTorque)
                        {
                            vals[i] = 0;
                        }
                        break;
                    default:
                        items = new ObservableCollection<SignalItem>();
                        break;
                }
                foreach (var item in items)
                {
                    // The first entry with either byte wins: a ValueA match means contact A,
                    // otherwise B. If nothing matches, the field keeps its previous value, null on
                    // first load, and the contact is left unchanged.
                    if (item.ValueA == vals[i] || item.ValueB == vals[i])
                    {
                        switch (i)
                        {
                            case 0:
                                this.positionSignal = item;
                                this.positionContact = item.ValueA == vals[i] ? ContactLimitTypes.OnlyA : ContactLimitTypes.OnlyB;
                                break;
                            case 1:
                                this.speedSignal = item;
                                this.speedContact = item.ValueA == vals[i] ? ContactLimitTypes.OnlyA : ContactLimitTypes.OnlyB;
                                break;
                            case 2:
                                this.torqueSignal = item;
                                this.torqueContact = item.ValueA == vals[i] ? ContactLimitTypes.OnlyA : ContactLimitTypes.OnlyB;
                                break;
                            default:
                                break;
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Leaves the parameter untouched while any enabled mode has no selection, so a half-filled
        /// pin never writes a partial value.
        /// </summary>
        private void CalcSettingValue()
        {
            if (this.IsEnablePosition && this.PositionSignal == null || this.IsEnableSpeed && this.SpeedSignal == null || this.IsEnableTorque && this.TorqueSignal == null)
            {
                return;
            }

            // Example: position 0x05, speed 0x12 and torque 0x07 pack to 0x05 + 0x1200 + 0x070000
            // = 0x071205, which sets only the low 24 bits. A null selection for a disabled mode
            // packs as 0xFF through the -1 cast.
            byte positionVal = (byte)GetSignalSettingValue(positionSignal, PositionContact);
            byte speedVal = (byte)GetSignalSettingValue(speedSignal, speedContact);
            byte torqueVal = (byte)GetSignalSettingValue(torqueSignal, torqueContact);
            ioParameter.Value = (positionVal + (speedVal << 8) + (torqueVal << 16));
        }

        /// <summary>
        /// Returns -1 when there is no selection, and callers cast it to a byte.
        /// </summary>
        private int GetSignalSettingValue(SignalItem signal, ContactLimitTypes contactLimit)
        {
            int returnVal = -1;
            if (signal != null)
            {
                returnVal = contactLimit == ContactLimitTypes.OnlyA ? signal.ValueA : signal.ValueB;
            }
            return returnVal;
        }
        /// <summary>
        /// Joins messages with newlines, with no newline before the first.
        /// </summary>
        private void AddErrorMessage(string message)
        {
            if (!string.IsNullOrEmpty(this.errorMessage))
            {
                this.errorMessage += "\n";
            }
            this.errorMessage += message;
        }

        /// <summary>
        /// Matches on ValueA first, so one entry's A byte wins over another entry's B byte of equal
        /// value; returns null when neither matches in the given direction.
        /// </summary>
        private PinSignalInfo GetPinSignalInfoByInputValue(byte value, bool isInput)
        {
            var infoA = this.pinSignalInfoList.Find(x => x.ValueA == value && x.IsInput == isInput);
            if (infoA != null)
            {
                return infoA;
            }
            else
            {
                return this.pinSignalInfoList.Find(x => x.ValueB == value && x.IsInput == isInput);
            }
        }
        #endregion
    }
}
