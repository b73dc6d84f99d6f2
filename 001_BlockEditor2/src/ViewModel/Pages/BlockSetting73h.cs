/*
 * Binds the settings page of a 73h comparison block to the fields of its current BlockItem: each
 * editable property reads or writes a field of currentItem.Block, so UpdateBlockItem must supply a
 * non-null item before the view reads anything. Setters that write block fields call
 * UndoManager.Instance.Do with the item before writing, then raise their own change notification,
 * and some also call the item's ParameterChanged. Arg1 selects what is compared, and its value
 * decides which of three panels (input signals, output signals or a numeric compare value) is
 * enabled and given height, and whether the operator combo is usable. The input signal selections,
 * the output signal flags and the numeric compare value all live in Arg7, so changing the target
 * resets that shared storage. Static helpers turn a block into display strings (condition text,
 * previous logical operation, compare value with unit) without needing a view-model instance.
 */
using BlockEditor2.Attributes;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    /// <summary>
    /// 73hブロックの設定画面のViewModelです。
    /// </summary>
    public class BlockSetting73h : PageVMBase
    {
        #region Fields

        /// <summary>
        /// ADUnit.
        /// </summary>
        private static readonly int ADUnit = 27888;

        /// <summary>
        /// アイテム.
        /// </summary>
        private BlockItem currentItem;

        /// <summary>
        /// 比較演算子コンボボックスの有効状態.
        /// </summary>
        private bool compareOperatorEnabled = true;

        /// <summary>
        /// 比較対象(入力信号)コンボボックスの有効状態.
        /// </summary>
        private bool compareTargetInputEnabled = true;

        /// <summary>
        /// 比較対象(出力信号)コンボボックスの有効状態.
        /// </summary>
        private bool compareTargetOutputEnabled = true;

        /// <summary>
        /// 比較対象(その他)コンボボックスの有効状態.
        /// </summary>
        private bool compareTargetOtherEnabled = true;

        #endregion

        /// <summary>
        /// 自ロジカル符号のコンストコンボボックスのリストを取得します。
        /// </summary>
        public List<SelfLosicals> SelfLosicalItems => Enum.GetValues(typeof(SelfLosicals)).Cast<SelfLosicals>().ToList();

        /// <summary>
        /// 自ロジカル符号.
        /// </summary>
        public SelfLosicals SelfLosical
        {
            // Arg5_L is cast straight to the enum, so a byte with no matching member comes back as
            // an unnamed enum value rather than failing.
            get
            {
                return (SelfLosicals)this.currentItem.Block.Arg5_L;
            }

            // The undo call comes before the write, while Arg5_L still holds its previous value.
            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg5_L = (byte)value;

                //反映
                this.currentItem.ParameterChanged();

                //再表示
                this.OnPropertyChanged(() => this.SelfLosical);
                // SelfLosicalInformation is derived from this same byte, so it is raised here as
                // well; otherwise its text would keep showing the old sign.
                this.OnPropertyChanged(() => this.SelfLosicalInformation);
            }
        }

        /// <summary>
        /// 自ロジカル符号の説明を取得します。
        /// </summary>
        public string SelfLosicalInformation
        {
            get
            {
                // Only KEEP and TURN have a description; any other value of Arg5_L falls through
                // to the empty string below.
                switch (this.SelfLosical)
                {
                    case SelfLosicals.KEEP:
                        return Resources.SelfLosicalKeepInfomationMsg;
                    case SelfLosicals.TURN:
                        return Resources.SelfLosicalTurnInfomationMsg;
                    default:
                        break;
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// 前ロジカル演算のコンストコンボボックスのリストを取得します。
        /// </summary>
        public List<PreviousLosicalOperations> PreviousLosicalOperationItems => Enum.GetValues(typeof(PreviousLosicalOperations)).Cast<PreviousLosicalOperations>().ToList();

        /// <summary>
        /// 前ロジカル演算.
        /// </summary>
        public PreviousLosicalOperations PreviousLosicalOperation
        {
            get
            {
                // Arg5_H stores the operation that GetPreviousLosicalOperationString compares with
                // AND when it builds the display text.
                return (PreviousLosicalOperations)this.currentItem.Block.Arg5_H;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg5_H = (byte)value;

                //反映
                this.currentItem.ParameterChanged();

                //再表示
                this.OnPropertyChanged(() => this.PreviousLosicalOperation);
            }
        }

        /// <summary>
        /// 前ロジカル演算の説明を取得します。
        /// </summary>
        public string PreviousLosicalOperationInformation
        {
            get
            {
                // The description is the same text whichever operation is chosen, so nothing needs
                // to raise this property when Arg5_H changes.
                return Resources.PreviousLosicalOperationInfomationMsg;
            }
        }

        /// <summary>
        /// 比較対象のコンストコンボボックスのリストを取得します。
        /// </summary>
        public List<CompareTargets> CompareTargetItems => Enum.GetValues(typeof(CompareTargets)).Cast<CompareTargets>().ToList();

        /// <summary>
        /// 比較対象を取得または設定します。
        /// </summary>
        public CompareTargets CompareTarget
        {
            get
            {
                // Arg1 is the compare target byte; UpdateBlockItem, GetActualCompareValue,
                // GetCompareValueUnit and GetConditionString all switch on it.
                return (CompareTargets)this.currentItem.Block.Arg1;
            }

            set
            {
                // Undo is called before the equality test, so choosing the target that is already
                // set still reaches UndoManager but changes nothing else.
                UndoManager.Instance.Do(this.currentItem);

                // Returning early when the target is unchanged keeps the current signal selections
                // or compare value, which the switch below would otherwise reset.
                if (this.currentItem.Block.Arg1 == (byte)value)
                {
                    return;
                }

                // The switch below reads Arg1 from the block, so the new value must be stored
                // first.
                this.currentItem.Block.Arg1 = (byte)value;

                //比較演算子の項目調整
                switch (this.currentItem.Block.Arg1)
                {
                    // Signal targets compare bit flags rather than a number, so the operator is
                    // forced and its combo disabled. Each of these assignments goes through its
                    // property setter, so each one also calls UndoManager.Instance.Do with the
                    // item.
                    case (byte)CompareTargets.InputSignal:
                        this.CompareOperator = CompareOperators73h.CommandPosition;

                        this.CompareOperatorComboEnabled = false;
                        // Setting this flag also clears the output and other enabled fields inside
                        // its setter.
                        this.CompareTargetInputEnabled = true;

                        // Only the active panel gets height 30. The heights have no change
                        // notification of their own, and the switch is followed by
                        // RaiseAllPropertyChanged.
                        this.CompareTargetInputHeight = 30;
                        this.CompareTargetOutputHeight = 0;
                        this.CompareTargetOtherHeight = 0;

                        // The ten input selections share Arg7's bit pairs with the output flags
                        // and with the numeric compare value, so each is reset to NoCompere to
                        // keep bits left by a previous target from carrying over.
                        this.SignalInputSI1 = SignalSettings.NoCompere;
                        this.SignalInputSI2 = SignalSettings.NoCompere;
                        this.SignalInputSI3 = SignalSettings.NoCompere;
                        this.SignalInputSI4 = SignalSettings.NoCompere;
                        this.SignalInputSI5 = SignalSettings.NoCompere;
                        this.SignalInputSI6 = SignalSettings.NoCompere;
                        this.SignalInputSI7 = SignalSettings.NoCompere;
                        this.SignalInputSI8 = SignalSettings.NoCompere;
                        this.SignalInputSI9 = SignalSettings.NoCompere;
                        this.SignalInputSI10 = SignalSettings.NoCompere;
                        break;
                    // Same pattern as the input case, applied to the output panel and its nine
                    // flags.
                    case (byte)CompareTargets.OutputSignal:
                        this.CompareOperator = CompareOperators73h.CommandPosition;

                        this.CompareOperatorComboEnabled = false;
                        this.CompareTargetOutputEnabled = true;

                        this.CompareTargetInputHeight = 0;
                        this.CompareTargetOutputHeight = 30;
                        this.CompareTargetOtherHeight = 0;

                        // S_RDY through TLC reuse the bit pairs of SI1 to SI6, while WARN1, WARN2
                        // and INP2 use byte 1 bits 3, 4 and 6, which no input property touches.
                        this.SignalOutput_S_RDY = SignalSettings.NoCompere;
                        this.SignalOutput_ALM = SignalSettings.NoCompere;
                        this.SignalOutput_INP = SignalSettings.NoCompere;
                        this.SignalOutput_BRK_OFF = SignalSettings.NoCompere;
                        this.SignalOutput_ZSP = SignalSettings.NoCompere;
                        this.SignalOutput_TLC = SignalSettings.NoCompere;
                        this.SignalOutput_WARN1 = SignalSettings.NoCompere;
                        this.SignalOutput_WARN2 = SignalSettings.NoCompere;
                        this.SignalOutput_INP2 = SignalSettings.NoCompere;
                        break;
                    // Every other target is numeric: the operator becomes selectable and keeps
                    // whatever Arg2 held, including a value forced earlier by a signal target.
                    default:
                        this.CompareOperatorComboEnabled = true;
                        this.CompareTargetOtherEnabled = true;

                        this.CompareTargetInputHeight = 0;
                        this.CompareTargetOutputHeight = 0;
                        this.CompareTargetOtherHeight = 30;

                        // Writing 0 through CompareValue replaces the whole Arg7, wiping any
                        // signal bit pairs; if Arg7 is already 0, that setter returns without
                        // calling UndoManager.
                        this.CompareValue = 0;
                        break;
                }

                // One refresh after the switch covers the heights and the enabled flags whose
                // backing fields were changed by another enabled setter without their own
                // notification.
                this.RaiseAllPropertyChanged();

                //反映
                this.currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// 比較演算子のコンストコンボボックスのリストを取得します。
        /// </summary>
        public List<CompareOperators73h> CompareOperatorItems => Enum.GetValues(typeof(CompareOperators73h)).Cast<CompareOperators73h>().ToList();

        /// <summary>
        /// 比較演算子を取得または設定します。
        /// </summary>
        public CompareOperators73h CompareOperator
        {
            get
            {
                // Arg2 holds the operator; for signal targets, CompareTarget and UpdateBlockItem
                // pin it to CommandPosition.
                return (CompareOperators73h)this.currentItem.Block.Arg2;
            }

            set
            {
                // There is no equality check here, so every assignment, including the forced ones
                // from UpdateBlockItem, calls Do, writes Arg2 and calls ParameterChanged.
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg2 = (byte)value;

                //再表示
                this.OnPropertyChanged(() => this.CompareOperator);

                //反映
                this.currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// 比較演算子(コンボボックス部)を取得または設定します。
        /// </summary>
        public bool CompareOperatorComboEnabled
        {
            get
            {
                return this.compareOperatorEnabled;
            }

            set
            {
                // This flag lives only in the view model and is not stored in the block, so
                // UpdateBlockItem recomputes it from Arg1 whenever an item is loaded.
                this.compareOperatorEnabled = value;
                this.OnPropertyChanged(() => this.CompareOperatorComboEnabled);
            }
        }

        /// <summary>
        /// 比較対象(入力信号)の高さを取得または設定します。
        /// </summary>
        public int CompareTargetInputHeight { get; set; }

        /// <summary>
        /// 比較対象(出力信号)の高さを取得または設定します。
        /// </summary>
        public int CompareTargetOutputHeight { get; set; }

        /// <summary>
        /// 比較対象(その他)の高さを取得または設定します。
        /// </summary>
        public int CompareTargetOtherHeight { get; set; }

        /// <summary>
        /// 比較対象(入力信号)コンボボックスの有効状態を取得または設定します。
        /// </summary>
        public bool CompareTargetInputEnabled
        {
            get
            {
                return this.compareTargetInputEnabled;
            }

            // Assigning any value, true or false, also clears the output and other flags. Only
            // this property's own notification is raised, so the other two are not announced here.
            set
            {
                this.compareTargetInputEnabled = value;
                this.compareTargetOutputEnabled = false;
                this.compareTargetOtherEnabled = false;

                this.OnPropertyChanged(() => this.CompareTargetInputEnabled);
            }
        }

        /// <summary>
        /// 比較対象(出力信号)コンボボックスの有効状態を取得または設定します。
        /// </summary>
        public bool CompareTargetOutputEnabled
        {
            get
            {
                return this.compareTargetOutputEnabled;
            }

            // Same rule as the input flag: assigning any value clears the input and other flags
            // without announcing them.
            set
            {
                this.compareTargetOutputEnabled = value;
                this.compareTargetInputEnabled = false;
                this.compareTargetOtherEnabled = false;

                this.OnPropertyChanged(() => this.CompareTargetOutputEnabled);
            }
        }

        /// <summary>
        /// 比較対象(その他)コンボボックスの有効状態を取得または設定します。
        /// </summary>
        public bool CompareTargetOtherEnabled
        {
            get
            {
                return this.compareTargetOtherEnabled;
            }

            // Same rule again: assigning any value clears the input and output flags without
            // announcing them.
            set
            {
                this.compareTargetOtherEnabled = value;
                this.compareTargetInputEnabled = false;
                this.compareTargetOutputEnabled = false;

                this.OnPropertyChanged(() => this.CompareTargetOtherEnabled);
            }
        }

        /// <summary>
        /// 信号選択のコンストコンボボックスのリストを取得します。
        /// </summary>
        public List<SignalSettings> SignalSettingItems => Enum.GetValues(typeof(SignalSettings)).Cast<SignalSettings>().ToList();

        /// <summary>
        /// 監視信号名の配列を取得します。
        /// </summary>
        public string[] SymbolSI
        {
            get
            {
                // There are always ten slots, one per input SI1 to SI10. Slots past the count of
                // WatchPinsConfigs stay null; for example, with 3 configs, rt[3] to rt[9] are
                // null.
                string[] rt = new string[10];
                for (int i = 0; i < rt.Length; i++)
                {
                    if (BlockEditorManager.Instance.WatchPinsConfigs.Count > i)
                    {
                        // Each symbol is wrapped in parentheses, so a symbol ABC becomes (ABC).
                        rt[i] = "(" + BlockEditorManager.Instance.WatchPinsConfigs[i].Symbol + ")";
                    }
                }

                return rt;
            }
        }

        /// <summary>
        /// 信号選択SI1を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI1
        {
            get
            {
                // SI1 reads the same bit pair that SignalOutput_S_RDY uses; which meaning applies
                // depends on Arg1.
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0;
            }

            set
            {
                // Undo is called before the write. Unlike CompareValue, there is no equality check
                // and no call to the item's ParameterChanged.
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI1);
            }
        }

        /// <summary>
        /// 信号選択SI2を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI2
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI2);
            }
        }

        /// <summary>
        /// 信号選択SI3を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI3
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI3);
            }
        }

        /// <summary>
        /// 信号選択SI4を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI4
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI4);
            }
        }

        /// <summary>
        /// 信号選択SI5を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI5
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI5);
            }
        }

        /// <summary>
        /// 信号選択SI6を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI6
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI6);
            }
        }

        /// <summary>
        /// 信号選択SI7を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI7
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit6_and_Byte2_Bit6;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit6_and_Byte2_Bit6 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI7);
            }
        }

        /// <summary>
        /// 信号選択SI8を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI8
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit7_and_Byte2_Bit7;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit7_and_Byte2_Bit7 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI8);
            }
        }

        /// <summary>
        /// 信号選択SI9を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI9
        {
            get
            {
                // SI9 and SI10 move to byte 1 bits 0 and 1, paired with byte 3 bits 0 and 1.
                return (SignalSettings)this.currentItem.Block.Arg7_Byte1_Bit0_and_Byte3_Bit0;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte1_Bit0_and_Byte3_Bit0 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI9);
            }
        }

        /// <summary>
        /// 信号選択SI10を取得または設定します。
        /// </summary>
        public SignalSettings SignalInputSI10
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte1_Bit1_and_Byte3_Bit1;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte1_Bit1_and_Byte3_Bit1 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalInputSI10);
            }
        }

        /// <summary>
        /// S-RDYフラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_S_RDY
        {
            get
            {
                // This is the same pair as SignalInputSI1, so both properties edit the same stored
                // bits.
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_S_RDY);
            }
        }

        /// <summary>
        /// S-ALMフラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_ALM
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_ALM);
            }
        }

        /// <summary>
        /// S-INPフラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_INP
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_INP);
            }
        }

        /// <summary>
        /// S-BRK-OFFフラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_BRK_OFF
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_BRK_OFF);
            }
        }

        /// <summary>
        /// S-ZSPフラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_ZSP
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_ZSP);
            }
        }

        /// <summary>
        /// S-TLCフラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_TLC
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_TLC);
            }
        }

        /// <summary>
        /// S-WARN1フラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_WARN1
        {
            get
            {
                // WARN1 uses byte 1 bit 3 with byte 3 bit 3, a pair that no input property shares.
                return (SignalSettings)this.currentItem.Block.Arg7_Byte1_Bit3_and_Byte3_Bit3;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte1_Bit3_and_Byte3_Bit3 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_WARN1);
            }
        }

        /// <summary>
        /// S-WARN2フラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_WARN2
        {
            get
            {
                return (SignalSettings)this.currentItem.Block.Arg7_Byte1_Bit4_and_Byte3_Bit4;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte1_Bit4_and_Byte3_Bit4 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_WARN2);
            }
        }

        /// <summary>
        /// S-INP2フラグを取得または設定します。
        /// </summary>
        public SignalSettings SignalOutput_INP2
        {
            get
            {
                // INP2 uses byte 1 bit 6 paired with byte 3 bit 6.
                return (SignalSettings)this.currentItem.Block.Arg7_Byte1_Bit6_and_Byte3_Bit6;
            }

            set
            {
                UndoManager.Instance.Do(this.currentItem);

                this.currentItem.Block.Arg7_Byte1_Bit6_and_Byte3_Bit6 = Convert.ToUInt32(value);

                //再表示
                this.OnPropertyChanged(() => this.SignalOutput_INP2);
            }
        }

        /// <summary>
        /// 比較値を取得または設定します。
        /// </summary>
        public int CompareValue
        {
            get
            {
                // Arg7 is read whole as an int, so the signal bit pairs and the compare value are
                // one stored number seen in two ways.
                return (int)this.currentItem.Block.Arg7;
            }

            set
            {
                // The equality check comes before the undo call, so an unchanged value skips
                // UndoManager, the notifications and ParameterChanged; CompareTarget relies on
                // this when it writes 0.
                if ((int)this.currentItem.Block.Arg7 == value)
                {
                    return;
                }

                UndoManager.Instance.Do(this.currentItem);

                // The int is cast to uint for storage and the getter casts it back, so negative
                // entries return unchanged.
                this.currentItem.Block.Arg7 = (uint)value;

                //再表示
                this.OnPropertyChanged(() => this.CompareValue);
                // ActualCompareValue formats Arg7, so it is raised here as well.
                this.OnPropertyChanged(() => this.ActualCompareValue);

                //反映
                this.currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// 実際の比較値を取得または設定します。
        /// </summary>
        public string ActualCompareValue
        {
            get
            {
                // This delegates to the static formatter, so the page, GetParam1 and
                // GetConditionString all show identical value text.
                return GetActualCompareValue(this.currentItem);
            }
        }

        /// <summary>
        /// 比較値の単位を取得します。
        /// </summary>
        public string CompareValueUnit
        {
            get
            {
                // Like ActualCompareValue, this is derived from Arg1 and has no setter of its own.
                return GetCompareValueUnit(this.currentItem);
            }
        }

        /// <summary>
        /// 73hブロックの設定画面のViewModelクラスの初期化
        /// </summary>
        public BlockSetting73h()
        {
            // All three panels start at height 30; UpdateBlockItem sets the two inactive ones to 0
            // once an item is loaded.
            CompareTargetInputHeight = 30;
            CompareTargetOutputHeight = 30;
            CompareTargetOtherHeight = 30;
        }

        /// <summary>
        /// パラメータ1の文字列を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>1パラメータの文字列.</returns>
        public static string GetParam1(BlockItem item)
        {
            // Parameter 1 is the formatted compare value, the same string the page shows as
            // ActualCompareValue.
            return GetActualCompareValue(item);
        }

        /// <summary>
        /// パラメータ2の文字列を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>2パラメータの文字列.</returns>
        public static string GetParam2(BlockItem item)
        {
            // Only parameter 1 has content for this block; parameters 2 to 4 are always empty.
            return string.Empty;
        }

        /// <summary>
        /// パラメータ3の文字列を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>3パラメータの文字列.</returns>
        public static string GetParam3(BlockItem item)
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ4の文字列を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>4パラメータの文字列.</returns>
        public static string GetParam4(BlockItem item)
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータタイトル1を作成します。
        /// </summary>
        /// <returns>1タイトル.</returns>
        public static string GetParamTitle1()
        {
            // Title 1 is the only non-empty title, matching GetParam1.
            return Resources.ComparisonValue;
        }

        /// <summary>
        /// パラメータタイトル2を作成します。
        /// </summary>
        /// <returns>2タイトル.</returns>
        public static string GetParamTitle2()
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータタイトル3を作成します。
        /// </summary>
        /// <returns>3タイトル.</returns>
        public static string GetParamTitle3()
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータタイトル4を作成します。
        /// </summary>
        /// <returns>4タイトル.</returns>
        public static string GetParamTitle4()
        {
            return string.Empty;
        }

        /// <summary>
        /// 前ロジカル演算の名称を作成します.
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>前ロジカル演算の名称.</returns>
        public static string GetPreviousLosicalOperationString(BlockItem item)
        {
            // The first block has no predecessor, and for index 0 the Index - 1 lookup below would
            // point before the list.
            if (item.Block.Index == 0)
            {
                //先頭はなし
                return string.Empty;
            }

            //1つ上のブロックを見る
            var previewBlock = BlockEditorManager.Instance.Params.Blocks[item.Block.Index - 1];

            //上が条件以外のブロックは、ANDとORを表示しない
            if (previewBlock.Code == 0x72 ||
                previewBlock.Code == 0x73 ||
                previewBlock.Code == 0x76)
            {
                // Only blocks whose predecessor has code 0x72, 0x73 or 0x76 reach this test. Only
                // AND is checked, so any other Arg5_H value displays OR.
                if (item.Block.Arg5_H == (byte)PreviousLosicalOperations.AND)
                {
                    return Resources.PreviousLosicalOperationAND;
                }
                else
                {
                    return Resources.PreviousLosicalOperationOR;
                }
            }

            // A predecessor with any other code gives no AND or OR text.
            return string.Empty;
        }

        /// <summary>
        /// 比較の説明文字列を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>比較の説明文字列.</returns>
        public static string GetConditionString(BlockItem item)
        {
            // Labels for the target and the operator come from EnumDisplayNameAttribute on the
            // enum member; the operator label is fetched even when a signal target later leaves it
            // out.
            string targetName = EnumDisplayNameAttribute.GetLabel((CompareTargets)item.Block.Arg1);
            string compareCondition;
            string actualCompareValue;

            //演算子の名称を取得する
            compareCondition = EnumDisplayNameAttribute.GetLabel((CompareOperators73h)item.Block.Arg2);

            string selfLogical;
            // Only 0 is treated as keep; any non-zero Arg5_L adds the negation text.
            if (item.Block.Arg5_L == 0)
            {
                //keepの場合は何も出さない
                selfLogical = string.Empty;
            }
            else
            {
                //turnの場合は論理の否定を付ける
                selfLogical = Resources.ParamConditionsNot;
            }

            //比較対象が信号の場合は比較値を出さない
            switch ((CompareTargets)item.Block.Arg1)
            {
                // Signal targets have no single value, so the text is ParamConditionsIf, the
                // negation if any, the target label and " ... )", with no operator.
                case CompareTargets.InputSignal:
                case CompareTargets.OutputSignal:
                    return Resources.ParamConditionsIf + selfLogical + targetName + " ... )";
                default:
                    actualCompareValue = GetActualCompareValue(item);
                    break;
            }

            // Numeric targets give ParamConditionsIf, the negation, the target label, the operator
            // label and the formatted value, separated by BlankStr and closed by
            // ParamConditionsEnd.
            return Resources.ParamConditionsIf + selfLogical + targetName + Resources.BlankStr + compareCondition + Resources.BlankStr + actualCompareValue + Resources.ParamConditionsEnd;
        }

        /// <summary>
        /// 実際の比較値を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>比較値(実値付き).</returns>
        public static string GetActualCompareValue(BlockItem item)
        {
            // Arg7 is reinterpreted as int, so stored values above int.MaxValue are formatted as
            // negative numbers.
            int compareValue = (int)item.Block.Arg7;
            switch ((CompareTargets)item.Block.Arg1)
            {
                case CompareTargets.CommandPosition:
                case CompareTargets.ActualPosition:
                case CompareTargets.PositionFollowingError:
                    // Positions use the #,0 format with the current culture's group separator; for
                    // example, 1234567 becomes 1,234,567 followed by the command unit in brackets.
                    return compareValue.ToString("#,0") + " [" + Resources.CommandUnit + "]";
                case CompareTargets.CommandSpeed:
                case CompareTargets.ActualSpeed:
                    // Speeds use the same format but read their unit from BlockEditorManager at
                    // call time, so the text follows the current velocity unit.
                    return compareValue.ToString("#,0") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
                case CompareTargets.CommandTorque:
                    // Torque is stored in tenths: 1234 becomes 123.4 and 1230 becomes 123, because
                    // #,0.# drops a zero decimal.
                    return (compareValue / 10.0).ToString("#,0.#") + " " + Resources.PercentUnitNoDecimal;
                case CompareTargets.TimeCount:
                    // Time counts are shown as whole numbers with the millisecond unit and no
                    // brackets.
                    return compareValue.ToString("#,0") + " " + Resources.MillisecondUnit;
                case CompareTargets.CommandPressure:
                case CompareTargets.ActualPressure:
                case CompareTargets.PressureFollowingError:
                    // Parameter (3, 39) scales the pressure. A value of 0 falls back to ADUnit, so
                    // the division below never divides by zero and calUnit equals compareValue.
                    int pressureUnit = BlockEditorManager.Instance.Params.GetValue(3, 39);
                    pressureUnit = (pressureUnit == 0) ? ADUnit : pressureUnit;
                    // With the fallback, compareValue 27888 gives calUnit 27888, then 27888 * 10 /
                    // 27888 = 10, shown as 10 with the volt unit.
                    long calUnit = compareValue * ADUnit / pressureUnit;
                    // Rounding to four places with AwayFromZero happens before the #,0.## format
                    // trims to two; for example, 1000 with the fallback gives 0.3586, displayed as
                    // 0.36.
                    double rt = Math.Round(((double)calUnit * 10) / ADUnit, 4, MidpointRounding.AwayFromZero);
                    return rt.ToString("#,0.##") + " " + Resources.VoltUnit;
                case CompareTargets.InputSignal:
                    // Signal targets show only the target's label, since Arg7 holds bit flags
                    // rather than a number.
                    return EnumDisplayNameAttribute.GetLabel(CompareTargets.InputSignal);
                case CompareTargets.OutputSignal:
                    return EnumDisplayNameAttribute.GetLabel(CompareTargets.OutputSignal);
                default:
                    // Targets not listed above, including unnamed byte values, give an empty
                    // string.
                    return string.Empty;
            }
        }

        /// <summary>
        /// 比較値の単位を作成します。
        /// </summary>
        /// <param name="item">ブロックアイテム.</param>
        /// <returns>比較値の単位.</returns>
        public static string GetCompareValueUnit(BlockItem item)
        {
            switch ((CompareTargets)item.Block.Arg1)
            {
                case CompareTargets.CommandPosition:
                case CompareTargets.ActualPosition:
                case CompareTargets.PositionFollowingError:
                    return " [" + Resources.CommandUnit + "]";
                case CompareTargets.CommandSpeed:
                case CompareTargets.ActualSpeed:
                    return " [" + BlockEditorManager.Instance.VelocityUnit + "]";
                case CompareTargets.CommandTorque:
                    // Torque gets a fixed 0.1% label, the scale of the raw stored value, whereas
                    // GetActualCompareValue divides by 10 and uses the percent label.
                    return "[0.1%]";
                case CompareTargets.TimeCount:
                    return Resources.MillisecondUnit;
                case CompareTargets.CommandPressure:
                case CompareTargets.ActualPressure:
                case CompareTargets.PressureFollowingError:
                    // Pressure targets get PressureGoalUnit, while GetActualCompareValue shows the
                    // converted value with VoltUnit.
                    return Resources.PressureGoalUnit;
                default:
                    // Signal targets and unnamed values fall here and get no unit.
                    return string.Empty;
            }
        }

        /// <summary>
        /// Blockitemを更新する.
        /// </summary>
        /// <param name="selected">更新対象のBlockItem</param>
        public void UpdateBlockItem(BlockItem selected)
        {
            // Every getter dereferences currentItem, so this call must receive a non-null item
            // before the view binds.
            this.currentItem = selected;

            //比較演算子の項目調整
            switch (this.currentItem.Block.Arg1)
            {
                case (byte)CompareTargets.InputSignal:
                    // The forced operator goes through the CompareOperator setter, so loading a
                    // signal block calls UndoManager.Instance.Do, writes Arg2 and calls the item's
                    // ParameterChanged even when Arg2 already held that value. Unlike
                    // CompareTarget, this leaves the stored signal selections as they are.
                    this.CompareOperator = CompareOperators73h.CommandPosition;

                    this.CompareOperatorComboEnabled = false;
                    this.CompareTargetInputEnabled = true;

                    this.CompareTargetInputHeight = 30;
                    this.CompareTargetOutputHeight = 0;
                    this.CompareTargetOtherHeight = 0;
                    break;
                case (byte)CompareTargets.OutputSignal:
                    this.CompareOperator = CompareOperators73h.CommandPosition;

                    this.CompareOperatorComboEnabled = false;
                    this.CompareTargetOutputEnabled = true;

                    this.CompareTargetInputHeight = 0;
                    this.CompareTargetOutputHeight = 30;
                    this.CompareTargetOtherHeight = 0;
                    break;
                // For numeric targets, the loaded CompareValue is kept and only the panel state
                // changes.
                default:
                    this.CompareOperatorComboEnabled = true;
                    this.CompareTargetOtherEnabled = true;

                    this.CompareTargetInputHeight = 0;
                    this.CompareTargetOutputHeight = 0;
                    this.CompareTargetOtherHeight = 30;
                    break;
            }

            // This runs once after the switch, so the newly loaded item is announced together with
            // the heights and enabled flags set above.
            this.RaiseAllPropertyChanged();
        }

        /// <summary>
        /// 設定項目が変更されたとき.
        /// </summary>
        public override void ParameterChanged()
        {
            // When the item reports a parameter change, the whole page is refreshed, because
            // several displayed strings derive from the same block fields.
            this.RaiseAllPropertyChanged();
        }
    }
}
