/*
 * Carries the history position to open on the drive recorder page. Index is fixed at construction.
 */
using System;

namespace SampleProject.ViewModel
{
    /// <summary>
    /// ドライブレコーダ画面へ移動する時の引数(表示する履歴の位置)
    /// </summary>
    public class DriveRecorderEventArgs : EventArgs
    {
        public DriveRecorderEventArgs(int index)
        {
            Index = index;
        }

        /// <summary>履歴の位置</summary>
        public int Index { get; }
    }
}
