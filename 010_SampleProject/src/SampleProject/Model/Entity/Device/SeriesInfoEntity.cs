namespace SampleProject.Model.Entity.Device
{
    /// <summary>
    /// シリーズ情報マスタ
    /// </summary>
    public class SeriesInfoEntity
    {
        /// <summary>Database名称</summary>
        public string DBName { get; set; }

        /// <summary>シリーズ名称</summary>
        public string SeriesName { get; set; }

        /// <summary>正規表現</summary>
        public string Regexp { get; set; }

        /// <summary>A6 判定FLG</summary>
        public bool IsA6 { get; set; }

        /// <summary>A7 判定FLG</summary>
        public bool IsA7 { get; set; }

        /// <summary>通信判定FLG</summary>
        public bool IsNetworkType { get; set; }

        /// <summary>EtherCAT判定FLG</summary>
        public bool IsECATType { get; set; }

        /// <summary>RTEX判定FLG</summary>
        public bool IsRTEXType { get; set; }

        /// <summary>アナログ入力判定FLG</summary>
        public bool HasAnalogIn { get; set; }

        /// <summary>タイムスタンプ判定FLG</summary>
        public bool HasTimestamp { get; set; }

        /// <summary>リニアアンプ判定FLG</summary>
        public bool IsLinearAmp { get; set; }

        /// <summary>    拡張パラメータ読み書き判定FLG   </summary>
        public bool IsParameterRWCommandEx { get; set; }

        /// <summary>   FFT拡張判定FLG   </summary>
        public bool IsFFTExtend { get; set; } = false;

        /// <summary>   レコーダ使用判定FLG   </summary>
        public bool HasRecorder { get; set; }

        /// <summary>   ブロック演算判定FLG   </summary>
        public bool IsBlockEditor { get; set; }


    }
}
