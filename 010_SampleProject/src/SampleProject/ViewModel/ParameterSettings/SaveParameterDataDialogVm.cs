using SampleProject.Model.Device;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// パラメータデータ保存ダイアログのViewModel
    /// </summary>
    public class SaveParameterDataDialogVm : DialogVmBase
    {
        /// <summary>
        /// 保存するパラメータデータ1件
        /// </summary>
        public class SaveParameterData
        {
            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="amp">パラメータを保存するアンプ</param>
            /// <param name="fileName">保存ファイル名(拡張子なし)</param>
            public SaveParameterData(ServoAmp amp, string fileName)
            {
                this.Amp = amp;
                this.FileName = fileName;
            }

            /// <summary>
            /// パラメータを保存するアンプ
            /// </summary>
            public ServoAmp Amp { get; }

            /// <summary>
            /// 保存ファイル名(拡張子なし)
            /// </summary>
            public string FileName { get; set; }

            /// <summary>
            /// 保存対象か
            /// </summary>
            public bool IsSaveTarget { get; set; }
        }

        public SaveParameterDataDialogVm()
        {
        }
    }
}
