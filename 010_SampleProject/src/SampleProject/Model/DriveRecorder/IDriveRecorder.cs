using SampleProject.Model.ParameterSettings;
using System.Collections.Generic;

namespace SampleProject.Model.DriveRecorder
{
    /// <summary>
    /// アンプのドライブレコーダ(測定条件とパラメータの対応)
    /// </summary>
    public interface IDriveRecorder
    {
        /// <summary>測定条件(InitDriveRecorderDataまではnull)</summary>
        DriveRecorderWaveGraphicParameter WaveGraphicParameter { get; set; }

        /// <summary>測定条件を作り、パラメータから読み込む</summary>
        void InitDriveRecorderData(long samplingCycleMin, List<Parameter> parameters);

        /// <summary>パラメータの値を測定条件に読み込む</summary>
        void UpdateDriveRecorderParameters(List<Parameter> parameters);

        /// <summary>測定条件をパラメータの値に書き戻す</summary>
        void UpdateParameters(List<Parameter> parameters);

        /// <summary>測定条件に対応するパラメータの値(ID→値)</summary>
        Dictionary<int, long> GetDriveRecorderParameter();
    }
}
