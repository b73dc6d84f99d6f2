using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using SampleProject.Model.Alarm;
using SampleProject.Types.Enums;
using static SampleProject.Model.Alarm.AlarmAndWarningsInfo;
using SampleProject.Model.WaveGraphic;

namespace SampleProject.Model.DeviceInformation
{
    /// <summary>
    /// IsReference keeps shared references and cycles, such as the Children tree, when serialized.
    /// The namespace is fixed so saved project files still match the contract even if the class
    /// moves.
    /// </summary>
    [DataContract(IsReference = true, Namespace = "http://schemas.datacontract.org/2004/07/SampleProject.Model")]
    [Serializable]
    public class DeviceInfo
    {
        /// <summary>
        /// Gets or sets the sequence no.
        /// </summary>
        [DataMember]
        public int SequenceNo { get; set; }

        /// <summary>
        /// Gets or sets the name of the series.
        /// </summary>
        [DataMember]
        public string SeriesName { get; set; }

        /// <summary>
        /// Gets or sets the name of the nick.
        /// </summary>
        [DataMember]
        public string NickName { get; set; }

        /// <summary>
        /// Gets or sets the product no.
        /// </summary>
        [DataMember]
        public string ProductNo { get; set; }

        /// <summary>
        /// Gets or sets the serial no.
        /// </summary>
        [DataMember]
        public string SerialNo { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is expanded.
        /// </summary>
        [DataMember]
        public bool IsExpanded { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is selected.
        /// </summary>
        [DataMember]
        public bool IsSelected { get; set; }

        /// <summary>
        /// Gets or sets the type of the connection.
        /// </summary>
        [DataMember]
        public ConnectionTypes ConnectionType { get; set; }

        /// <summary>
        /// Gets or sets the children.
        /// </summary>
        [DataMember]
        public List<DeviceInfo> Children { get; set; }

        /// <summary>
        /// Parameters
        /// </summary>
        [DataMember]
        public List<ParameterSetting> Parameters { get; set; }

        /// <summary>
        /// アラーム・ワーニング情報
        /// </summary>
        [DataMember]
        public List<AlarmInfo> AlarmAndWarnings { get; set; }

        /// <summary>
        /// 同時発報アラーム情報
        /// </summary>
        [DataMember]
        public List<SimultaneousAlarmInfo> SimultaneousAlarms { get; set; }

        /// <summary>
        /// ワーニング番号
        /// </summary>
        [DataMember]
        public byte CurrentWarning { get; set; }

        /// <summary>
        /// 制御制限度合
        /// </summary>
        [DataMember]
        public int WarningFlg { get; set; }

        /// <summary>
        /// グローバル波形設定情報
        /// </summary>
        [DataMember]
        public WaveGraphicParameter WaveGraphicParameter { get; set; }

        #region DeviceTree比較用

        /// <summary>
        /// ソフトウェアバージョン（CPU1）
        /// </summary>
        [DataMember]
        public string CPU1Version { get; set; }

        /// <summary>
        /// ソフトウェアバージョン（CPU2）
        /// </summary>
        [DataMember]
        public string CPU2Version { get; set; }

        /// <summary>
        /// ソフトウェアリビジョン（CPU1）
        /// </summary>
        [DataMember]
        public string CPU1Revision { get; set; }

        #endregion
    }
}
