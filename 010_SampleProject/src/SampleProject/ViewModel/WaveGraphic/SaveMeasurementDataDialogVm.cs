/*
 * Defines the view model of the measurement-data save dialog and the record for each of its rows.
 * Each row holds the amplifier, the data, a file name, a save flag, and a choice of graph name
 * kept as a list plus a selected index.
 */
using System.Collections.Generic;
using SampleProject.Model.Device;
using SampleProject.Model.WaveGraphic;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 測定データ保存ダイアログのViewModel
    /// </summary>
    public class SaveMeasurementDataDialogVm : DialogVmBase
    {
        /// <summary>
        /// 保存する測定データ1件(WgdFileIOが保存対象のものをファイルに書く)
        /// </summary>
        public class SaveMeasurementData
        {
            /// <summary>
            /// 測定したアンプ
            /// </summary>
            public ServoAmp Amp { get; set; }

            /// <summary>
            /// 測定データ
            /// </summary>
            public WaveGraphicData WaveGraphicData { get; set; }

            /// <summary>
            /// 保存ファイル名
            /// </summary>
            public string FileName { get; set; }

            /// <summary>
            /// 保存対象か
            /// </summary>
            public bool IsSaveTarget { get; set; }

            /// <summary>
            /// グラフ名の選択肢
            /// </summary>
            public List<string> GraphNameList { get; set; } = new List<string>();

            /// <summary>
            /// 選択中のグラフ名のインデックス
            /// </summary>
            public int SelectedNameIndex { get; set; }
        }

        /// <summary>
        /// The constructor sets no state. Each new SaveMeasurementData starts with an empty
        /// GraphNameList and a SelectedNameIndex of 0, so the index points at nothing until names
        /// are added.
        /// </summary>
        public SaveMeasurementDataDialogVm()
        {
        }
    }
}
