/*
 * Backs the editor page for a conditional or select jump block, exposing fields of the selected
 * BlockItem's Block (comparison target, operator, compare value or signal slots, condition type,
 * stop flag and jump index) as bindable properties. UpdateBlockItem must run first because it sets
 * currentItem, which every instance getter and setter dereferences; it also picks which of the
 * input, output or other panels is visible and enabled. Each editing setter passes currentItem to
 * UndoManager.Instance.Do before writing, then raises notifications, and most also call
 * currentItem.ParameterChanged. The static helpers build the condition text, the scaled compare
 * value, its unit and the jump warning.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BlockEditor2.Attributes;
using BlockEditor2.Model;
using BlockEditor2.Properties;

namespace BlockEditor2.ViewModel.Pages
{
    /// <summary>
    /// Base source for 'Conditional jump' and 'Select Jump'
    /// </summary>
    public class BlockSetting0Ah : PageVMBase
    {
        #region Fields
        /// <summary>
        /// Fixed scale used only in the pressure branch of GetActualCompareValue, both as the
        /// fallback divisor and as the scale for the displayed result.
        /// </summary>
        private static readonly int ADUnit = 27888;

        /// <summary>
        /// Block being edited; stays null until UpdateBlockItem is called, so any property read
        /// before then throws a NullReferenceException.
        /// </summary>
        private BlockItem currentItem;
        /// <summary>
        /// Backing flags for the enabled states. They start true, and each Compare*Enabled setter
        /// clears the other two target flags.
        /// </summary>
        private bool compareOperatorEnabled = true;
        private bool compareTargetInputEnabled = true;
        private bool compareTargetOutputEnabled = true;
        private bool compareTargetOtherEnabled = true;
        #endregion

        #region Properties
        /// <summary>
        /// Bound to a button that raises MoveToBlock with the current jump index; it is built in
        /// the constructor.
        /// </summary>
        public Common.DelegateCommand MoveToJumpBlockCommand { get;private set;}
        #endregion

        #region Events
        /// <summary>
        /// Raised with the block index stored in Arg2_4; when no handler is attached, raising it
        /// does nothing because of the null-conditional invoke.
        /// </summary>
        public event Action<int> MoveToBlock=null;
        #endregion

        #region Constructor
        /// <summary>
        /// Creates the page with no block selected; UpdateBlockItem must follow before bindings
        /// read the block-backed properties.
        /// </summary>
        public BlockSetting0Ah()
        {
            // All three panel heights start at 30 until UpdateBlockItem or the CompareTarget
            // setter sets the unused two to 0.
            this.CompareTargetInputHeight = 30;
            this.CompareTargetOutputHeight = 30;
            this.CompareTargetOtherHeight = 30;
            // command
            MoveToJumpBlockCommand=new Common.DelegateCommand(this.MoveToJumpBlockCommandExec);
        }
        #endregion

        #region StopThisBlock
        /// <summary>
        /// A true value is stored as Arg5_H = 0 and false as 1. Reading returns true only for 0, so
        /// any other stored byte reads as false.
        /// </summary>
        public bool StopThisBlock
        {
            get
            {
                return (currentItem.Block.Arg5_H == 0);
            }
            set
            {
                // Called before the write, so whatever it records sees the block as it was before
                // this change.
                UndoManager.Instance.Do(currentItem);
                if (value)
                {
                    currentItem.Block.Arg5_H = 0;
                }
                else
                {
                    currentItem.Block.Arg5_H = 1;
                }
                currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.StopThisBlock);
            }
        }
        #endregion

        #region ConditionItems, ConditionType
        public List<ConditionTypes> ConditionItems
        {
            get
            {
                // Builds a new list from the enum on every read, in declaration order.
                return Enum.GetValues(typeof(ConditionTypes)).Cast<ConditionTypes>().ToList();
            }
        }

        /// <summary>
        /// Arg5_L is cast straight to the enum with no range check, so an undefined byte comes back
        /// as an unnamed enum value.
        /// </summary>
        public ConditionTypes ConditionType
        {
            get
            {
                return (ConditionTypes)currentItem.Block.Arg5_L;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg5_L = (byte)value;
                this.OnPropertyChanged(() => this.ConditionType);
                currentItem.ParameterChanged();
            }
        }
        #endregion

        #region CompareTargetItems, CompareTarget
        /// <summary>
        /// Targets offered in the combo box; it is rebuilt on every read so that it follows the
        /// current BlockVersion.
        /// </summary>
        public List<CompareTargets> CompareTargetItems
        {
            get
            {
                var list = Enum.GetValues(typeof(CompareTargets)).Cast<CompareTargets>().ToList();
                // For block version 0 the three pressure targets are removed from the list; all
                // other versions keep the full enum.
                if (BlockEditorManager.Instance.BlockVersion == 0)
                {
                    list.Remove(CompareTargets.CommandPressure);
                    list.Remove(CompareTargets.ActualPressure);
                    list.Remove(CompareTargets.PressureFollowingError);
                }
                return list;
            }
        }

        /// <summary>
        /// Arg1 holds the comparison target. Setting a different target changes which panel is
        /// visible and resets the fields that belonged to the old target.
        /// </summary>
        public CompareTargets CompareTarget
        {
            get
            {
                return (CompareTargets)currentItem.Block.Arg1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                // Setting the same target is a no-op apart from the undo call above, so the stored
                // operator and compare value survive.
                if (currentItem.Block.Arg1 != (byte)value)
                {
                    currentItem.Block.Arg1 = (byte)value;

                    // Each branch sets the enabled flags and heights, then rewrites the block:
                    // signal targets force the operator and clear their signal slots, and other
                    // targets zero Arg7. The notifications for the heights are raised by hand
                    // because those properties are auto-properties that raise nothing themselves.
                    switch (currentItem.Block.Arg1)
                    {
                        case (byte)CompareTargets.InputSignal:
                            CompareOperatorComboEnabled = false;
                            CompareTargetInputEnabled = true;
                            CompareTargetInputHeight = 30;
                            CompareTargetOutputHeight = 0;
                            CompareTargetOtherHeight = 0;

                            // Signal comparisons use a fixed NotEqualTo operator; the combo box is
                            // disabled above so that it cannot be changed. The ten SI slots below
                            // are then set to NoCompere.
                            currentItem.Block.Code =(byte)CompareOperators.NotEqualTo;
                            currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit6_and_Byte2_Bit6 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit7_and_Byte2_Bit7 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte1_Bit0_and_Byte3_Bit0 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte1_Bit1_and_Byte3_Bit1 = Convert.ToUInt32(SignalSettings.NoCompere);

                            // Refreshes the operator and all ten SignalInput bindings so the view
                            // shows the values just written.
                            this.OnPropertyChanged(() => this.CompareOperatorComboEnabled);
                            this.OnPropertyChanged(() => this.CompareTargetInputEnabled);
                            this.OnPropertyChanged(() => this.CompareTargetInputHeight);
                            this.OnPropertyChanged(() => this.CompareTargetOtherHeight);
                            this.OnPropertyChanged(() => this.CompareTargetOutputHeight);
                            this.OnPropertyChanged(() => this.CompareOperator);
                            this.OnPropertyChanged(() => this.SignalInputSI1);
                            this.OnPropertyChanged(() => this.SignalInputSI2);
                            this.OnPropertyChanged(() => this.SignalInputSI3);
                            this.OnPropertyChanged(() => this.SignalInputSI4);
                            this.OnPropertyChanged(() => this.SignalInputSI5);
                            this.OnPropertyChanged(() => this.SignalInputSI6);
                            this.OnPropertyChanged(() => this.SignalInputSI7);
                            this.OnPropertyChanged(() => this.SignalInputSI8);
                            this.OnPropertyChanged(() => this.SignalInputSI9);
                            this.OnPropertyChanged(() => this.SignalInputSI10);
                            break;
                        
                        // Output signals reset nine slots, matching the nine SignalOutput
                        // properties. Six of these slots are the same fields as SI1 to SI6; WARN1,
                        // WARN2 and INP2 use their own bits.
                        case (byte)CompareTargets.OutputSignal:
                            CompareOperatorComboEnabled = false;
                            CompareTargetOutputEnabled = true;
                            CompareTargetInputHeight = 0;
                            CompareTargetOutputHeight = 30;
                            CompareTargetOtherHeight = 0;

                            currentItem.Block.Code = (byte)CompareOperators.NotEqualTo;
                            currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte1_Bit3_and_Byte3_Bit3 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte1_Bit4_and_Byte3_Bit4 = Convert.ToUInt32(SignalSettings.NoCompere);
                            currentItem.Block.Arg7_Byte1_Bit6_and_Byte3_Bit6 = Convert.ToUInt32(SignalSettings.NoCompere);

                            this.OnPropertyChanged(() => this.CompareOperatorComboEnabled);
                            this.OnPropertyChanged(() => this.CompareTargetInputEnabled);
                            this.OnPropertyChanged(() => this.CompareTargetInputHeight);
                            this.OnPropertyChanged(() => this.CompareTargetOtherHeight);
                            this.OnPropertyChanged(() => this.CompareTargetOutputHeight);
                            this.OnPropertyChanged(() => this.CompareOperator);
                            this.OnPropertyChanged(() => this.SignalOutput_S_RDY);
                            this.OnPropertyChanged(() => this.SignalOutput_ALM);
                            this.OnPropertyChanged(() => this.SignalOutput_INP);
                            this.OnPropertyChanged(() => this.SignalOutput_BRK_OFF);
                            this.OnPropertyChanged(() => this.SignalOutput_ZSP);
                            this.OnPropertyChanged(() => this.SignalOutput_TLC);
                            this.OnPropertyChanged(() => this.SignalOutput_WARN1);
                            this.OnPropertyChanged(() => this.SignalOutput_WARN2);
                            this.OnPropertyChanged(() => this.SignalOutput_INP2);
                            break;
                        
                        // Numeric targets re-enable the operator combo box and start from a
                        // compare value of 0.
                        default:
                            CompareOperatorComboEnabled = true;
                            CompareTargetOtherEnabled = true;
                            CompareTargetInputHeight = 0;
                            CompareTargetOutputHeight = 0;
                            CompareTargetOtherHeight = 30;
                            // Clearing Arg7 also drops any signal slot settings left from a
                            // previous signal target, and CompareValue then reads 0.
                            currentItem.Block.Arg7 = 0;
                            this.OnPropertyChanged(() => this.CompareValue);
                            this.OnPropertyChanged(() => this.ActualCompareValue);

                            this.OnPropertyChanged(() => this.CompareOperatorComboEnabled);
                            this.OnPropertyChanged(() => this.CompareTargetOtherHeight);
                            this.OnPropertyChanged(() => this.CompareTargetInputEnabled);
                            this.OnPropertyChanged(() => this.CompareTargetOutputHeight);
                            this.OnPropertyChanged(() => this.CompareTargetInputHeight);

                            break;
                    }

                    // Raised after every real target change because both the unit text and the
                    // formatted value depend on Arg1.
                    this.OnPropertyChanged(() => this.CompareValueUnit);
                    this.OnPropertyChanged(() => this.ActualCompareValue);
                    currentItem.ParameterChanged();
                }
            }
        }
        #endregion

        #region CompareOperatorItems, CompareOperator
        public List<CompareOperators> CompareOperatorItems
        {
            get
            {
                return Enum.GetValues(typeof(CompareOperators)).Cast<CompareOperators>().ToList();
            }
        }

        /// <summary>
        /// Code holds the comparison operator. For signal targets UpdateBlockItem and the
        /// CompareTarget setter overwrite it with NotEqualTo.
        /// </summary>
        public CompareOperators CompareOperator
        {
            get
            {
                return (CompareOperators)currentItem.Block.Code;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Code = (byte)value;
                this.OnPropertyChanged(() => this.CompareOperator);
                currentItem.ParameterChanged();
            }
        }
        #endregion

        #region CompareOperatorComboEnabled, CompareTarget heights and enabled states
        /// <summary>
        /// Sets and gets whether the Compare Operator is enabled.
        /// </summary>
        public bool CompareOperatorComboEnabled
        {
            // Plain backing-field property; it raises its own notification but does not touch the
            // block.
            get
            {
                return compareOperatorEnabled;
            }
            set
            {
                compareOperatorEnabled = value;
                this.OnPropertyChanged(() => this.CompareOperatorComboEnabled);
            }
        }

        /// <summary>
        /// Sets and gets compareTargetInputheight.
        /// </summary>
        public int CompareTargetInputHeight
        {
            // Auto-property with no change notification. Callers raise OnPropertyChanged
            // themselves or rely on the full refresh in UpdateBlockItem.
            get;
            set;
        }

        /// <summary>
        /// Sets and gets CompareTargetOutputHeight.
        /// </summary>
        public int CompareTargetOutputHeight
        {
            get;
            set;
        }

        /// <summary>
        /// Sets and gets CompareTargetOtherHeight.
        /// </summary>
        public int CompareTargetOtherHeight
        {
            get;
            set;
        }

        /// <summary>
        /// Sets and gets whether the Compre Target input is enabled.
        /// </summary>
        public bool CompareTargetInputEnabled
        {
            get
            {
                return compareTargetInputEnabled;
            }
            // Setting this property clears the other two target flags only in their backing
            // fields, without raising notifications for them, whether the new value is true or
            // false.
            set
            {
                compareTargetInputEnabled = value;
                this.compareTargetOutputEnabled = false;
                this.compareTargetOtherEnabled = false;
                this.OnPropertyChanged(() => this.CompareTargetInputEnabled);
            }
        }

        /// <summary>
        /// Sets and gets whether the Compre Target output is enabled.
        /// </summary>
        public bool CompareTargetOutputEnabled
        {
            get
            {
                return compareTargetOutputEnabled;
            }
            set
            {
                compareTargetOutputEnabled = value;
                this.compareTargetInputEnabled = false;
                this.compareTargetOtherEnabled = false;
                this.OnPropertyChanged(() => this.CompareTargetOutputEnabled);
            }
        }

        /// <summary>
        /// Sets and gets whether the Compre Target others is enabled.
        /// </summary>
        public bool CompareTargetOtherEnabled
        {
            get
            {
                return compareTargetOtherEnabled;
            }
            set
            {
                compareTargetOtherEnabled = value;
                this.compareTargetInputEnabled = false;
                this.compareTargetOutputEnabled = false;
                this.OnPropertyChanged(() => this.CompareTargetOtherEnabled);
            }
        }
        #endregion
        
        #region SignalSettingItems, SignalInputSI1~10, SignalOutput_S_RDY/ALM/INP/BRK_OFF/ZSP/TLC/WARN1/WARN2/INP2
        /// <summary>
        /// Choices for every signal slot combo box; the same enum is used for both input and output
        /// slots.
        /// </summary>
        public List<SignalSettings> SignalSettingItems
        {
            get
            {
                return Enum.GetValues(typeof(SignalSettings)).Cast<SignalSettings>().ToList();
            }
        }

        /// <summary>
        /// Returns ten labels built from WatchPinsConfigs, each as "(" + Symbol + ")". When there
        /// are fewer configs, the remaining entries stay null; for example, 4 configs give labels
        /// at indexes 0 to 3 and null at 4 to 9.
        /// </summary>
        public string[] SymbolSI
        {
            get
            {
                string[] symbol = new string[10];
                for (int i = 0; i < symbol.Length; i++)
                {
                    // Bounds check against the live config count, so a short list leaves nulls
                    // instead of throwing.
                    if(BlockEditorManager.Instance.WatchPinsConfigs.Count > i)
                    {
                        symbol[i] = "(" + BlockEditorManager.Instance.WatchPinsConfigs[i].Symbol + ")";
                    }
                }
                return symbol;
            }
        }

        /// <summary>
        /// SI1 to SI10 each map one signal setting onto one named Arg7 field. The setters record
        /// undo and raise only their own property, without calling ParameterChanged.
        /// </summary>
        public SignalSettings SignalInputSI1
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI1);
            }
        }
        public SignalSettings SignalInputSI2
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI2);
            }
        }
        public SignalSettings SignalInputSI3
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI3);
            }
        }
        public SignalSettings SignalInputSI4
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI4);
            }
        }
        public SignalSettings SignalInputSI5
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI5);
            }
        }
        public SignalSettings SignalInputSI6
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI6);
            }
        }
        public SignalSettings SignalInputSI7
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit6_and_Byte2_Bit6;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit6_and_Byte2_Bit6 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI7);
            }
        }
        public SignalSettings SignalInputSI8
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit7_and_Byte2_Bit7;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit7_and_Byte2_Bit7 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI8);
            }
        }
        public SignalSettings SignalInputSI9
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte1_Bit0_and_Byte3_Bit0;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte1_Bit0_and_Byte3_Bit0 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI9);
            }
        }
        public SignalSettings SignalInputSI10
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte1_Bit1_and_Byte3_Bit1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte1_Bit1_and_Byte3_Bit1 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalInputSI10);
            }
        }

        /// <summary>
        /// Uses the same Arg7 field as SignalInputSI1, so the input and output views read the same
        /// stored value; which one is shown depends on the selected target.
        /// </summary>
        public SignalSettings SignalOutput_S_RDY
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit0_and_Byte2_Bit0 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_S_RDY);
            }
        }
        public SignalSettings SignalOutput_ALM
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit1_and_Byte2_Bit1 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_ALM);
            }
        }
        public SignalSettings SignalOutput_INP
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit2_and_Byte2_Bit2 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_INP);
            }
        }
        public SignalSettings SignalOutput_BRK_OFF
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit3_and_Byte2_Bit3 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_BRK_OFF);
            }
        }
        public SignalSettings SignalOutput_ZSP
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit4_and_Byte2_Bit4 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_ZSP);
            }
        }
        public SignalSettings SignalOutput_TLC
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0_Bit5_and_Byte2_Bit5 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_TLC);
            }
        }
        /// <summary>
        /// WARN1, WARN2 and INP2 read Byte1 bits 3, 4 and 6, which no SignalInput property touches.
        /// </summary>
        public SignalSettings SignalOutput_WARN1
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte1_Bit3_and_Byte3_Bit3;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte1_Bit3_and_Byte3_Bit3= Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_WARN1);
            }
        }
        public SignalSettings SignalOutput_WARN2
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte1_Bit4_and_Byte3_Bit4;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte1_Bit4_and_Byte3_Bit4 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_WARN2);
            }
        }
        public SignalSettings SignalOutput_INP2
        {
            get
            {
                return (SignalSettings)currentItem.Block.Arg7_Byte1_Bit6_and_Byte3_Bit6;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte1_Bit6_and_Byte3_Bit6 = Convert.ToUInt32(value);
                this.OnPropertyChanged(() => this.SignalOutput_INP2);
            }
        }
        #endregion
       
        #region CompareValue, CompareValueUnit
        /// <summary>
        /// Raw compare value from Arg7, cast to int for binding. The displayed, scaled form is
        /// ActualCompareValue.
        /// </summary>
        public int CompareValue
        {
            get
            {
                return (int)currentItem.Block.Arg7;
            }
            set
            {
                // Undo is recorded and notifications raised only when the stored value actually
                // changes. ActualCompareValue is refreshed as well because it is derived from
                // Arg7.
                if (currentItem.Block.Arg7 != (uint)value)
                {
                    UndoManager.Instance.Do(currentItem);
                    currentItem.Block.Arg7 = (uint)value;
                    this.OnPropertyChanged(() => this.CompareValue);
                    this.OnPropertyChanged(() => this.ActualCompareValue);
                    currentItem.ParameterChanged();
                }
            }
        }

        /// <summary>
        /// Delegates to the static helper so that the page and the other callers share one mapping
        /// from target to unit.
        /// </summary>
        public string CompareValueUnit
        {
            get
            {
                return GetCompareValueUnit(currentItem);
            }
        }

        /// <summary>
        /// Formatted, scaled compare value for the current block; see GetActualCompareValue for the
        /// rules per target.
        /// </summary>
        public string ActualCompareValue
        {
            get
            {
                return GetActualCompareValue(currentItem);
            }
        }
        #endregion

        #region JumpToItems,JumpTo
        /// <summary>
        /// Shared display list from the BlockItemsSelections singleton. Its positions are the block
        /// indexes stored in Arg2_4.
        /// </summary>
        public List<string> BlockItems
        {
            get
            {
                return BlockItemsSelections.Instance.Blocks;
            }
        }
        /// <summary>
        /// The jump target is stored as an index into BlockItems, not as text.
        /// </summary>
        public string JumpTo
        {
            get
            {
                // An Arg2_4 at or beyond the list's Count makes the List indexer throw
                // ArgumentOutOfRangeException.
                return BlockItems[currentItem.Block.Arg2_4];
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                // IndexOf returns -1 for text that is not in the list, and Convert.ToUInt16 throws
                // OverflowException for -1, so only listed strings can be stored. JumpToError is
                // raised next because validity depends on the new index.
                currentItem.Block.Arg2_4 = Convert.ToUInt16(BlockItems.IndexOf(value));
                currentItem.ParameterChanged();
                OnPropertyChanged(() => this.JumpTo);
                OnPropertyChanged(() => this.JumpToError);
            }
        }

        /// <summary>
        /// Empty string when the jump target is acceptable, otherwise the invalid-jump message from
        /// GetWarningString.
        /// </summary>
        public string JumpToError
        {
            get { return GetWarningString(currentItem); }
        }
        #endregion

        #region methods
        /// <summary>
        /// This is a pre-Next-Block checking if the Item stop this block
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static bool CanGoNext(BlockItem item)
        {
            // Only Arg5_L equal to 1 returns false; every other value, including 0, returns true.
            if (item.Block.Arg5_L == 1)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Get JumpTo warning string
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetWarningString(BlockItem item)
        {
            // Validates Arg2_4 against the current parameter block list and the block types
            // supported by the current BlockVersion.
            List<Block> blocks = BlockEditorManager.Instance.Params.Blocks;
            ushort jump= item.Block.Arg2_4;
            // SupportedBlocks is indexed by BlockVersion, so each version has its own set of
            // allowed block codes.
            List<BlockItem.BlockFunctionTypes> s = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];

            // Arg2_4 indexes the block list directly, so an index at or beyond blocks.Count gets
            // the warning too.
            if(jump >= blocks.Count || !s.Any(b=>blocks[jump].Code == (byte)b))
            {
                // The || short-circuits, so blocks[jump] is read only after the bounds test has
                // passed.
                return Properties.Resources.MsgErrorJumpBlockInvalid;
            }

            // A supported target is still rejected when it is itself a jump or next-block type, so
            // this block may only land on a block of another kind.
            switch (blocks[jump].Code)
            {
                case (byte)BlockItem.BlockFunctionTypes.ConditionalJump:
                case (byte)BlockItem.BlockFunctionTypes.SelectJump:
                case (byte)BlockItem.BlockFunctionTypes.NextBlockNo:
                case (byte)BlockItem.BlockFunctionTypes.NextBlockNoWithPassPoint:
                    return Properties.Resources.MsgErrorJumpBlockInvalid;
            }

            return string.Empty;
        }

        /// <summary>
        /// Get Condition String
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetConditionString(BlockItem item)
        {
            // Builds the condition summary text, for example "(IF <target> <operator> 1,000
            // [unit])", or "(IF <target> ... )" for signal targets.
            string target, compareOperator, compareValue;

            // Pressure targets get the unsupported label unless ContainsParameter(3, 39) returns
            // true; all other targets use their display-name attribute.
            var isPressureTarget = Block.IsCompareTargetPressureType((CompareTargets)item.Block.Arg1);
            var hasNoDa2uConv = BlockEditorManager.Instance.Params.ContainsParameter(3, 39);
            target = (isPressureTarget && !hasNoDa2uConv) ? Properties.Resources.BlockItemNameUnsupported : EnumDisplayNameAttribute.GetLabel((CompareTargets)item.Block.Arg1);
            compareOperator = EnumDisplayNameAttribute.GetLabel((CompareOperators)item.Block.Code);

            // Signal targets have no single compare value, so they get a placeholder and skip
            // GetActualCompareValue.
            switch ((CompareTargets)item.Block.Arg1)
            {
                case CompareTargets.InputSignal:
                case CompareTargets.OutputSignal:
                    return "(IF " + target + " ... )";

                default:
                    // Uses the same formatting as the page's ActualCompareValue, so the summary
                    // and the editor show the same text.
                    compareValue = GetActualCompareValue(item);
                    return "(IF " + target + " " + compareOperator + " " + compareValue + ")";
            }
        }

        /// <summary>
        /// Get Actual Compare Value string.
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetActualCompareValue(BlockItem item)
        {
            // Arg7 is read as int, then formatted or scaled according to the target in Arg1;
            // targets without a case give an empty string.
            var v = (int)item.Block.Arg7;
            int divisor;
            long targetAD;
            switch ((CompareTargets)item.Block.Arg1)
            {
                case CompareTargets.CommandPosition:
                case CompareTargets.ActualPosition:
                case CompareTargets.PositionFollowingError:
                    // Shows the raw value with group separators, for example 1234567 as "1,234,567
                    // [unit]"; the separator follows the current culture.
                    return v.ToString("#,0") + " [" + Properties.Resources.CommandUnit + "]";

                case CompareTargets.CommandSpeed:
                case CompareTargets.ActualSpeed:
                    return v.ToString("#,0") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";

                case CompareTargets.CommandTorque:
                    // Stored in tenths of a percent: 1234 becomes "123.4 [%]" and 1000 becomes
                    // "100 [%]", because "#,0.#" drops a zero tenth.
                    return (v / 10.0).ToString("#,0.#") + " [%]";

                case CompareTargets.TimeCount:
                    return v.ToString("#,0") + " " + Properties.Resources.MillisecondUnit;

                case CompareTargets.CommandPressure:
                case CompareTargets.ActualPressure:
                case CompareTargets.PressureFollowingError:
                    // A parameter value of 0 is replaced by ADUnit, which avoids dividing by zero
                    // and makes targetAD equal to v.
                    divisor = BlockEditorManager.Instance.Params.GetValue(3, 39);
                    divisor = (divisor == 0) ? ADUnit : divisor;
                    // The multiplication and division are done in integer arithmetic, so the
                    // result is truncated. For example, v = 1000 with divisor 13944 gives 1000 *
                    // 27888 / 13944 = 2000.
                    targetAD = v * ADUnit / divisor;
                    // Continuing the example, 2000 * 10.0 / 27888 = 0.71715... rounds to 0.7172,
                    // and the "#,0.##" format then shows "0.72". With the fallback divisor, v =
                    // 27888 shows "10".
                    var compareValueOfPressure = Math.Round(targetAD * 10.0 / ADUnit, 4, MidpointRounding.AwayFromZero);
                    return compareValueOfPressure.ToString("#,0.##") + " " + Properties.Resources.VoltUnit;

                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Get Compare Value's unit
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetCompareValueUnit(BlockItem item)
        {
            // Unit labels follow the same target groups as GetActualCompareValue. Torque uses the
            // PercentUnit resource and pressure uses PressureGoalUnit here, rather than the "[%]"
            // and VoltUnit text appended there.
            switch ((CompareTargets)item.Block.Arg1)
            {
                case CompareTargets.CommandPosition:
                case CompareTargets.ActualPosition:
                case CompareTargets.PositionFollowingError:
                    return "[" + Properties.Resources.CommandUnit + "]";

                case CompareTargets.CommandSpeed:
                case CompareTargets.ActualSpeed:
                    return "[" + BlockEditorManager.Instance.VelocityUnit + "]";

                case CompareTargets.CommandTorque:
                    return Properties.Resources.PercentUnit;

                case CompareTargets.TimeCount:
                    return Properties.Resources.MillisecondUnit;

                case CompareTargets.CommandPressure:
                case CompareTargets.ActualPressure:
                case CompareTargets.PressureFollowingError:
                    return Properties.Resources.PressureGoalUnit;

                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Get Warning
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static bool GetWarning(BlockItem item)
        {
            // True exactly when GetWarningString returns a non-empty message.
            return GetWarningString(item) != string.Empty;
        }

        /// <summary>
        /// Update BlockItem to change its parameter
        /// </summary>
        /// <param name="selected"></param>
        public void UpdateBlockItem(BlockItem selected)
        {
            // Must run before any instance property is used. It selects the block, sets the panel
            // layout for its target, then refreshes every binding.
            currentItem = selected;

            // Mirrors the layout branches of the CompareTarget setter, but leaves the signal slots
            // and Arg7 alone so the stored values are kept.
            switch (currentItem.Block.Arg1)
            {
                case (byte)CompareTargets.InputSignal:
                    {
                        // The operator is forced to NotEqualTo directly, with no undo record and
                        // no ParameterChanged call, whenever a signal-target block is loaded.
                        currentItem.Block.Code = (byte)CompareOperators.NotEqualTo;
                        CompareOperatorComboEnabled = false;
                        CompareTargetInputEnabled = true;
                        CompareTargetInputHeight = 30;
                        CompareTargetOutputHeight = 0;
                        CompareTargetOtherHeight = 0;
                    }
                    break;

                case (byte)CompareTargets.OutputSignal:
                    {
                        currentItem.Block.Code = (byte)CompareOperators.NotEqualTo;
                        CompareOperatorComboEnabled = false;
                        CompareTargetOutputEnabled = true;
                        CompareTargetInputHeight = 0;
                        CompareTargetOutputHeight = 30;
                        CompareTargetOtherHeight = 0;
                    }
                    break;

                default:
                    {
                        CompareOperatorComboEnabled = true;
                        CompareTargetOtherEnabled = true;
                        CompareTargetInputHeight = 0;
                        CompareTargetOutputHeight = 0;
                        CompareTargetOtherHeight = 30;
                    }
                    break;
            }

            // CompareOperator is raised separately, then RaiseAllPropertyChanged runs; this also
            // covers the heights, which have no notification of their own.
            this.OnPropertyChanged(() => this.CompareOperator);
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Any outside change to the block's parameters refreshes every binding on this page.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        public void MoveToJumpBlockCommandExec()
        {
            // Passes the stored jump index, not the text shown in JumpTo; currentItem must already
            // be set.
            MoveToBlock?.Invoke(currentItem.Block.Arg2_4);
        }
        #endregion
    }

}
