/*
 * Backs a dialog that defines a search table from a start and end position plus either a step or a
 * count. The input type decides which of those two fields is enabled. OK checks the range, derives
 * the field that was not entered from the one that was, sets `Ok` and raises `CloseWindowEvent`.
 * Cancel closes with `Ok` false. Messages are shown by raising an event whose handler fills in the
 * result.
 */
using SolveRex.ViewModel;
using Gantry.Model;
using Gantry.Properties;
using System;
using System.Collections.ObjectModel;
using System.Windows;
using static SolveRex.MessageDialog;

namespace Gantry.ViewModel.Dialogs
{
    public class GantryTableDialogVm : ViewModelBase
    {
        private int startPosition;
        /// <summary>
        /// By default the range runs from 0 to 10000.
        /// </summary>
        private int endPosition = 10000;

        public enum InputTypes
        {
            Step,
            Count
        }
        private InputTypes inputType;
        private int stepValue = 200;
        private int countValue = 100;
        private bool stepValueEnabled;
        private bool countValueEnabled;

        public ObservableCollection<AdjustmentItem> AdjustmentItems { get; private set; } = new ObservableCollection<AdjustmentItem>();

        public int PositionMinValue { get; private set; } = Int32.MinValue;
        public int PositionMaxValue { get; private set; } = Int32.MaxValue;
        public int StepMinValue { get; private set; } = 1;
        public int StepMaxValue { get; private set; } = Int32.MaxValue;
        public int CountMinValue { get; private set; } = 1;
        /// <summary>
        /// This cap is enforced in OK only when the count is derived from a step.
        /// </summary>
        public int CountMaxValue { get; private set; } = 250;
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;
        public event EventHandler<EventArgs> CloseWindowEvent;

        public GantryTableDialogVm()
        {
            OkCommand = new DelegateCommand(OkCommandExec);
            CancelCommand = new DelegateCommand(CancelCommandExec);

            // This goes through the property rather than the field so the enabled flags get set.
            // Otherwise both flags would stay false.
            InputType = InputTypes.Count;
        }

        public int StartPosition
        {
            get => startPosition;
            set
            {
                startPosition = value;
                OnPropertyChanged(() => StartPosition);
            }
        }

        public int EndPosition
        {
            get => endPosition;
            set
            {
                endPosition = value;
                OnPropertyChanged(() => EndPosition);
            }
        }

        public InputTypes InputType
        {
            get => inputType;
            set
            {
                switch (value)
                {
                    case InputTypes.Step:
                        CountValueEnabled = false;
                        StepValueEnabled = true;
                        break;
                    case InputTypes.Count:
                        CountValueEnabled = true;
                        StepValueEnabled = false;
                        break;
                    // Any other value leaves both enabled flags as they were.
                    default:
                        break;
                }

                inputType = value;
                OnPropertyChanged(() => InputType);
            }
        }

        public int StepValue
        {
            get => stepValue;
            set
            {
                stepValue = value;
                OnPropertyChanged(() => StepValue);
            }
        }

        public int CountValue
        {
            get => countValue;
            set
            {
                countValue = value;
                OnPropertyChanged(() => CountValue);
            }
        }

        public bool StepValueEnabled
        {
            get => stepValueEnabled;
            set
            {
                stepValueEnabled = value;
                OnPropertyChanged(() => StepValueEnabled);
            }
        }

        public bool CountValueEnabled
        {
            get => countValueEnabled;
            set
            {
                countValueEnabled = value;
                OnPropertyChanged(() => CountValueEnabled);
            }
        }

        public bool Ok { get; private set; }
        public DelegateCommand OkCommand { get; private set; }
        public DelegateCommand CancelCommand { get; private set; }

        public MessageBoxResult ShowMessageDialog(String message, MessageTypes type = MessageTypes.Information)
        {
            var arg = new ShowMessageArgs() { Message = message, Type = type };
            ShowMessageDialogEvent?.Invoke(this, arg);
            // `Result` is whatever the handler set. With no subscriber it stays at the default,
            // `MessageBoxResult.None`.
            return arg.Result;
        }

        public void OkCommandExec()
        {
            if (StartPosition >= EndPosition)
            {
                ShowMessageDialog(Resources.MsgErrorInputNumber);
                return;
            }

            int tmpStep = 0;
            // `long` keeps the difference from overflowing when the range spans most of the
            // `Int32` values, such as -2e9 to 2e9.
            long delta = (long)EndPosition - (long)StartPosition;
            switch (InputType)
            {
                case InputTypes.Step:
                    tmpStep = StepValue;
                    // Integer division includes both endpoints. For example, 0 to 10000 with a
                    // step of 200 gives 10000 / 200 + 1 = 51 points.
                    var count = (delta / tmpStep) + 1;
                    if (count > CountMaxValue)
                    {
                        ShowMessageDialog(String.Format(Resources.MsgErrorSearchCountOver, count, CountMaxValue));
                        return;
                    }
                    // The cast fits because the count was just checked against `CountMaxValue`.
                    CountValue = (int)count;
                    break;

                case InputTypes.Count:
                    // A count of 1 would divide by zero below, so the step is set to 1 instead.
                    if (CountValue == 1)
                    {
                        tmpStep = 1;
                    }
                    else
                    {
                        // The division truncates. For example, 0 to 10000 with a count of 100
                        // gives 10000 / 99 = 101, so the last point stops at 9999.
                        tmpStep = (int)(delta / (CountValue - 1));
                    }

                    // For example, 0 to 50 with a count of 100 gives 50 / 99 = 0, which is
                    // rejected.
                    if (tmpStep < StepMinValue)
                    {
                        ShowMessageDialog(String.Format(Resources.MsgErrorSearchStepTooSmall, StepMinValue));
                        return;
                    }
                    StepValue = tmpStep;
                    break;
            }

            // `Ok` is set before the close event so a handler reading it sees the outcome.
            Ok = true;
            CloseWindowEvent?.Invoke(this, null);
        }

        public void CancelCommandExec()
        {
            Ok = false;
            CloseWindowEvent?.Invoke(this, null);
        }
    }
}
