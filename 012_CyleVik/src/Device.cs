using CyleVik.Models;
using System;
using System.Collections.Generic;

namespace CyleVik
{
    /// <summary>
    /// Deviceクラス
    /// </summary>
    [Serializable]
    public class Device
    {
        /// <summary>
        /// 波形トリガ読み取り完了フラグ
        /// </summary>
        private bool[] isReadTriggerValue { get; } = new bool[8];

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="productNo"></param>
        /// <param name="serialNo"></param>
        public Device(string productNo, string serialNo)
        {
            // ProductNo and SerialNo can only be set here, so they stay fixed for the life of the
            // object.
            ProductNo = productNo;
            SerialNo = serialNo;

            // This fills one 16-byte receive buffer and one 16-byte send buffer per axis for
            // indices 0 to 255. Each list therefore starts with 256 entries, or 4096 bytes.
            for (int axis = 0; axis < 256; axis++)
            {
                // Every axis gets its own array, so writing to one axis never affects another.
                RTEXRecvData.Add(new byte[16]);
                RTEXSendData.Add(new byte[16]);
            }
        }

        /// <summary>
        /// オンライン状態
        /// </summary>
        public bool IsOnline { get; set; } = true;

        /// <summary>
        /// アンプ状態
        /// </summary>
        public AmpState State { get; set; } = new AmpState();


        /// <summary>
        /// EtherCAT状態
        /// </summary>
        public byte EtherCatState { get; set; } = 2;

        /// <summary>
        /// ブロック指令データ番号取得
        /// </summary>
        public int BlockMotionNo { get; set; } = 0;

        /// <summary>
        /// 取得したポジションが絶対位置かどうかのフラグ
        /// </summary>
        public bool IsAbsOutputMode { get; set; } = default;

        /// <summary>
        /// 有効フラグ
        /// </summary>
        public bool IsUseMovingStartTrigger { get; set; } = default;

        /// <summary>
        /// チャンネルを使用しているかのフラグ
        /// </summary>
        public bool[] IsUseWaveGraphChanngel { get; } = new bool[8];

        /// <summary>
        /// 回転方向
        /// </summary>
        public int RotateDirection { get; set; } = 0;

        /// <summary>
        /// サーボON/OFF状態
        /// </summary>
        public bool IsServoOn { get; set; } = default;

        /// <summary>
        /// USBBP状態
        /// </summary>
        public bool IsUsbBP { get; set; } = default;

        /// <summary>
        /// 品番
        /// </summary>
        public string ProductNo { get; private set; }

        /// <summary>
        /// シリアル番号
        /// </summary>
        public string SerialNo { get; private set; }

        /// <summary>
        /// ニックネーム
        /// </summary>
        public string NickName { get; set; }

        /// <summary>
        /// アラームNo [Main]
        /// </summary>
        public int AlarmNoMain { get; set; }

        /// <summary>
        /// アラームNo [Sub]
        /// </summary>
        public int AlarmNoSub { get; set; }

        /// <summary>
        /// アラーム発生要因
        /// </summary>
        public int AlarmNoFactor { get; set; }

        /// <summary>
        /// ワーニングNo
        /// </summary>
        public byte WarningNo { get; set; }

        /// <summary>
        /// アラーム発生中Main番号1
        /// </summary>
        public int SimultaneousAlarm1Main { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Sub番号１
        /// </summary>
        public int SimultaneousAlarm1Sub { get; set; } = 0;

        /// <summary>
        /// アラーム発生中発生要因１
        /// </summary>
        public int SimultaneousAlarm1Factor { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Main番号２
        /// </summary>
        public int SimultaneousAlarm2Main { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Sub番号２
        /// </summary>
        public int SimultaneousAlarm2Sub { get; set; } = 0;

        /// <summary>
        /// アラーム発生中発生要因２
        /// </summary>
        public int SimultaneousAlarm2Factor { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Main番号３
        /// </summary>
        public int SimultaneousAlarm3Main { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Sub番号３
        /// </summary>
        public int SimultaneousAlarm3Sub { get; set; } = 0;

        /// <summary>
        /// アラーム発生中発生要因３
        /// </summary>
        public int SimultaneousAlarm3Factor { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Main番号４
        /// </summary>
        public int SimultaneousAlarm4Main { get; set; } = 0;

        /// <summary>
        /// アラーム発生中Sub番号４
        /// </summary>
        public int SimultaneousAlarm4Sub { get; set; } = 0;

        /// <summary>
        /// アラーム発生中発生要因４
        /// </summary>
        public int SimultaneousAlarm4Factor { get; set; } = 0;

        /// <summary>
        /// ワーニング発生中No 1
        /// </summary>
        public byte SimultaneousWarning1No { get; set; } = 0;

        /// <summary>
        /// ワーニング発生中No 2
        /// </summary>
        public byte SimultaneousWarning2No { get; set; } = 0;

        /// <summary>
        /// ワーニング発生中No 3
        /// </summary>
        public byte SimultaneousWarning3No { get; set; } = 0;

        /// <summary>
        /// ワーニング発生中No 4
        /// </summary>
        public byte SimultaneousWarning4No { get; set; } = 0;

        /// <summary>
        /// 波形グラフ生成
        /// </summary>
        public List<short>[] WaveGraphData { get; set; }

        /// <summary>
        /// モニタ値  
        /// </summary>
        public List<int[]> MonitorData { get; set; }

        /// <summary>
        /// サーボアンプ状態
        /// </summary>
        public int ServoAmpState { get; set; }

        /// <summary>
        /// 受信したRTEXデータ
        /// </summary>
        public List<byte[]> RTEXRecvData { get; set; } = new List<byte[]>();

        /// <summary>
        /// 送信予約したRTEXデータ
        /// </summary>
        public List<byte[]> RTEXSendData { get; set; } = new List<byte[]>();

        /// <summary>
        /// 周波数分析状態
        /// </summary>
        public byte A7FftStatus { get; set; } = 0;

        /// <summary>
        /// FFT解析進捗率
        /// </summary>
        public byte ProgressRate { get; set; } = 0;

        /// <summary>
        /// 最後にタイムスタンプを取得した時刻
        /// </summary>
        public DateTime? ReadFFTDataTime { get; set; } = null;

        /// <summary>
        /// タイムスタンプ
        /// </summary>
        public ulong Timestamp { get; set; } = 0;

        /// <summary>
        /// 波形タイムスタンプ
        /// </summary>
        public ulong TimestampWave { get; set; } = 0;

        /// <summary>
        /// Aシリーズかどうかのフラグ
        /// </summary>
        public bool IsA6 { get; set; } = true;

        /// <summary>
        /// オートチューニング状態
        /// </summary>
        public byte A7TuningStatus { get; set; } = 0;

        /// <summary>
        /// 劣化診断情報
        /// </summary>
        public DeteriorationDiagnosisInfo DeteriorationDiagnosisInfo { get; set; } = new DeteriorationDiagnosisInfo();

        /// <summary>
        /// 波形トリガ読み取り完了フラグ設定
        /// </summary>
        /// <param name="channel">チャネル</param>
        public void SetWaveTriggerReadedFlag(byte channel)
        {
            // The channel must be 0 to 7, because the flag array has 8 entries. Any other value
            // throws IndexOutOfRangeException.
            isReadTriggerValue[channel] = true;

            // The flags reset only once every channel marked in IsUseWaveGraphChanngel has been
            // read. Channels that are not in use are ignored. If no channel is in use, the first
            // call resets at once.
            bool isOK = true;
            for(int tch = 0; tch < 8; ++tch)
            {
                // For example, if channels 0 and 2 are in use, reading channel 0 finds channel 2
                // still pending and leaves the flags set. Reading channel 2 after that clears all
                // eight flags.
                if(IsUseWaveGraphChanngel[tch] == true && isReadTriggerValue[tch] == false)
                {
                    isOK = false;
                    break;
                }
            }

            // The reset clears the flag for the channel that was just set, so the next round of
            // trigger reads starts from nothing.
            if(isOK == true)
                ResetMovingStartTrigger();
        }
        /// <summary>
        /// 波形トリガ読み取り完了フラグ初期化
        /// </summary>
        public void ResetMovingStartTrigger()
        {
            // RotateDirection goes back to 0 together with the flags, so a reset also drops the
            // direction stored for the previous trigger.
            RotateDirection = 0;
            // This clears all eight flags, including those for channels that are not in use.
            for(int tch = 0; tch < isReadTriggerValue.Length; ++tch)
                isReadTriggerValue[tch] = false;
        }
    }
}
