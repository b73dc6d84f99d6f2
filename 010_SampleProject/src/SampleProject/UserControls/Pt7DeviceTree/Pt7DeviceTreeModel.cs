using SampleProject.Drivers;
using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Types.Enums;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;

namespace SampleProject.UserControls.Pt7DeviceTree
{
    #region 型定義
    /// <summary>
    /// 子要素を持つか、持たないかのフラグを扱うenum型
    /// </summary>
    public enum DeviceTreeItemTypes
    {
        /// <summary>種別無し</summary>
        Unknown,

        /// <summary>親要素</summary>
        Parent,

        /// <summary>子要素</summary>
        Child,
    }

    /// <summary>表示状態</summary>
    public enum DisplayStates
    {
        /// <summary>非表示状態</summary>
        Non,

        /// <summary>OFF状態</summary>
        Off,

        /// <summary>サーボOFF状態</summary>
        ServoOff,

        /// <summary>警報状態</summary>
        Warrning,

        /// <summary>サーボON状態</summary>
        ServoOn,

        /// <summary>エラー状態</summary>
        Error
    }

    /// <summary>エンコーダ種別</summary>
    public enum EncoderType
    {
        /// <summary>不明</summary>
        Unknown,

        /// <summary>絶対値</summary>
        Absolute,

        /// <summary>インクリメンタル</summary>
        Incremental,

        /// <summary>リニア</summary>
        Linear
    }

    /// <summary>
    /// Interface of UserControlTreeView
    /// </summary>
    public interface IDeviceTreeItem
    {
        /// <summary>子要素を持たないか、持つか</summary>
        DeviceTreeItemTypes DeviceTreeItemTypes { get; }

        /// <summary>並び順のno.</summary>
        int SequenceNo { get; set; }

        /// <summary>シリーズ名</summary>
        string SeriesName { get; }

        /// <summary>略称シリーズ名</summary>
        string OmissionSeriesName { get; }

        /// <summary>NickName</summary>
        string NickName { get; set; }

        /// <summary>表示用の名前</summary>
        string DisplayName { get; }

        /// <summary>型番</summary>
        string ProductNo { get; set; }

        /// <summary>製造番号</summary>
        string SerialNo { get; set; }

        /// <summary>Expanded(True:Expanded, False:Unexpanded)</summary>
        bool IsExpanded { get; set; }

        /// <summary>Select(True:Selected, False:No Selected)</summary>
        bool IsSelected { get; set; }

        /// <summary>Visibility Status</summary>
        Visibility Visibility { get; set; }
        /// <summary>Image</summary>
        ImageSource Icon { get; }

        /// <summary>Select Enable(True:Enable, False:Disable)</summary>
        bool IsEnabled { get; set; }

        /// <summary>子要素のコレクション</summary>
        IEnumerable<IDeviceTreeItem> Children { get; }

        /// <summary>接続種別</summary>
        ConnectionTypes ConnectionType { get; set; }

        /// <summary>接続状態</summary>
        ConnectionStatus ConnectionState { get; set; }

        /// <summary>子要素を持つか(tty)</summary>
        bool HasChildrenItem { get; }

        /// <summary>親要素の場合に、子要素が選択されているか(tty)</summary>
        bool IsParentSelected { get; set; }

        /// <summary>アラーム数</summary>
        int AlarmCount { get; set; }

        /// <summary>ワーニング数</summary>
        int WarningCount { get; set; }

        /// <summary>オフラインモードか？</summary>
        bool IsOfflineMode { get; set; }

        /// <summary>Display State</summary>
        DisplayStates DisplayState { get; }

        /// <summary>Display State Text</summary>
        string DisplayStateText { get; }

        /// <summary>エンコーダID</summary>
        int EncoderId { get; set; }

        /// <summary>エンコーダ種別</summary>
        EncoderType EncoderType { get; set; }

        /// <summary>シングルターン</summary>
        int SingleTurn { get; set; }

        /// <summary>マルチターン</summary>
        int MultiTurn { get; set; }

        /// <summary>タイムスタンプ リンク先リソースID</summary>
        string TimeStampTypeStr { get; set; }

        /// <summary>デバイスツリーの状態設定</summary>
        DeviceTreeState DeviceTreeViewState { get; set; }

        /// <summary>サーボON,サーボOFFのイベントハンドラ。モード状態一覧からのサーボ状態変化を検知するために使用。</summary>
        /// <param name="sender">送信者情報</param>
        /// <param name="isServoOn">サーボステートがオンか？(true:サーボオン)(false:サーボオフ)</param>
        void ServoStateChangeEventHandler(object sender, bool isServoOn);
    }

    /// <summary>Waveform Measurement Status</summary>
    public enum WaveMeasurementStatus
    {
        /// <summary> State to Nothing</summary>
        Non,

        /// <summary> State to Ok</summary>
        Ok,

        /// <summary> State to Trigger</summary>
        Trigger,

        /// <summary> State to Sampling</summary>
        Sampling,

        /// <summary> State to Error</summary>
        Error
    }
    #endregion
}
