/*
 * Backs a modeless settling-time dialog that works on a list of measurement data sets. The owner
 * can replace that list while the dialog stays open. The dialog reports back only through two
 * events: one asks to show or hide the line cursor, and one is raised when the dialog closes.
 */
using System;
using System.Collections.Generic;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 整定時間ダイアログのViewModel
    /// ※モードレスで表示し、閉じた時に呼出し元へ通知する
    /// </summary>
    public class SettingStabilizationTimeDialogVm : DialogVmBase
    {
        private List<WaveGraphicData> datas;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="datas">整定時間を求める対象データ</param>
        public SettingStabilizationTimeDialogVm(List<WaveGraphicData> datas)
        {
            this.Title = Properties.Resources.TitleSettingStabilizationTimeDialog;
            this.datas = datas;
        }

        /// <summary>
        /// ラインカーソルの表示を切り替える時のイベント
        /// </summary>
        public event Action<bool> VisibleCursol;

        /// <summary>
        /// ダイアログを閉じた時のイベント
        /// </summary>
        public event Action ClosedEvent;

        /// <summary>
        /// Gets 整定時間を求める対象データ
        /// </summary>
        public List<WaveGraphicData> Datas => this.datas;

        /// <summary>
        /// 対象データを更新する
        /// </summary>
        /// <param name="datas">対象データ</param>
        public void UpdateDatas(List<WaveGraphicData> datas)
        {
            this.datas = datas;
            // Replaces the whole list and notifies Datas, so bound views pick up the new data
            // without reopening the dialog.
            this.OnPropertyChanged(() => this.Datas);
        }

        /// <summary>
        /// ラインカーソルの表示を切り替える
        /// </summary>
        /// <param name="isVisible">表示するか</param>
        public void SetCursolVisible(bool isVisible)
        {
            // With no subscriber, the request is dropped.
            this.VisibleCursol?.Invoke(isVisible);
        }

        /// <summary>
        /// 閉じる時に呼出し元へ通知する
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            this.ClosedEvent?.Invoke();
            // ClosedEvent fires first so the owner can drop its reference; returning false lets
            // the close go ahead every time.
            return false;
        }
    }
}
