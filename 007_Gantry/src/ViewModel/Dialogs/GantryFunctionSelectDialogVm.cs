/*
 * Backs a dialog that picks whether an axis takes the torque or the position function. Assigning
 * Axis1 drives everything: it re-raises both availability flags, preselects a function and
 * refreshes OkCommand's enabled state. Availability comes from the axis product's GantryValidType:
 * DualTorque allows torque, DualPosition allows position, and MixedModel allows both, with torque
 * preferred. The caller reads Ok and SelectedFunction after CloseWindowEvent; Cancel leaves Ok
 * false and clears the selection.
 */
using SolveRex;
using SolveRex.ViewModel;
using Minas6Tools.Common;
using System;
using System.Windows;

namespace Gantry.ViewModel.Dialogs
{
    /// <summary>
    /// 軸機能選択ダイアログ用のViewModel
    /// </summary>
    public class GantryFunctionSelectDialogVm : ViewModelBase
    {
        /// <summary>
        /// The two functions offered; SelectedFunction is nullable, so null can mean that no choice
        /// was made.
        /// </summary>
        public enum FunctionTypes
        {
            Torque,
            Position
        }
        public GantryFunctionSelectDialogVm()
        {
            this.OkCommand = new DelegateCommand(this.OkCommandExec, CanOkCommandExec);
            this.CancelCommand = new DelegateCommand(this.CancelCommandExec);
        }

        /// <summary>
        /// ウインドウを閉じる要求イベント
        /// </summary>
        public event EventHandler<EventArgs> CloseWindowEvent;

        private Device axis1;
        /// <summary>
        /// 軸1情報
        /// </summary>
        public Device Axis1
        {
            set
            {
                this.axis1 = value;
                this.OnPropertyChanged(() => Axis1);

                // IsEnableTorque and IsEnablePosition are computed from axis1, so they must be
                // re-announced after it changes.
                this.OnPropertyChanged(() => IsEnableTorque);
                this.OnPropertyChanged(() => IsEnablePosition);

                // Torque wins when both are allowed, so MixedModel preselects Torque; if neither
                // is allowed, the previous selection is left unchanged.
                if (IsEnableTorque)
                {
                    this.SelectedFunction = FunctionTypes.Torque;
                }
                else if (IsEnablePosition)
                {
                    this.SelectedFunction = FunctionTypes.Position;
                }

                // Without this call, the OK button would keep the enabled state computed for the
                // previous axis.
                this.OkCommand.RaiseCanExecuteChanged();
            }
            get
            {
                return this.axis1;
            }
        }

        /// <summary>
        /// 軸機能がトルク選択可能かどうか
        /// </summary>
        public bool IsEnableTorque
        {
            get
            {
                // With no axis assigned, torque counts as available while position does not.
                if (this.axis1 == null)
                    return true;

                // Each branch requires a non-null Model before the product type is checked; any
                // other GantryValidType yields false.
                if ((this.axis1.Model != null) && (this.axis1.Product.GantryValidType == Product.GantryType.DualTorque))
                {
                    return true;
                }
                else if ((this.axis1.Model != null) && (this.axis1.Product.GantryValidType == Product.GantryType.MixedModel))
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// 軸機能が位置選択可能かどうか
        /// </summary>
        public bool IsEnablePosition
        {
            get
            {
                if (this.axis1 == null)
                    return false;

                if ((this.axis1.Model != null) && (this.axis1.Product.GantryValidType == Product.GantryType.DualPosition))
                {
                    return true;
                }
                else if ((this.axis1.Model != null) && (this.axis1.Product.GantryValidType == Product.GantryType.MixedModel))
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// 軸情報の確定を行ったか
        /// </summary>
        public bool Ok { get; private set; }

        /// <summary>
        /// 軸情報の確定コマンド
        /// </summary>
        public DelegateCommand OkCommand { get; private set; }

        /// <summary>
        /// キャンセルコマンド
        /// </summary>
        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>
        /// 軸機能選択結果
        /// </summary>
        private FunctionTypes? selectedFunction;
        /// <summary>
        /// 軸機能選択結果
        /// </summary>
        public FunctionTypes? SelectedFunction
        {
            set
            {
                this.selectedFunction = value;
                this.OnPropertyChanged(() => SelectedFunction);
            }
            get
            {
                return this.selectedFunction;
            }
        }

        public void OkCommandExec()
        {
            this.Ok = true;

            this.CloseWindowEvent?.Invoke(this, null);
        }
        public bool CanOkCommandExec()
        {
            // OK is enabled when at least one function is selectable for the current axis.
            return (IsEnableTorque || IsEnablePosition) ? true : false;
        }

        public void CancelCommandExec()
        {
            // Cleared so that a cancelled dialog reports no function, even if Axis1 had
            // preselected one.
            this.SelectedFunction = null;

            this.CloseWindowEvent?.Invoke(this, null);
        }
    }
}
