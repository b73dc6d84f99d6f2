namespace SampleProject.Model.DeviceInformation.EncoderInfo
{
    /// <summary>
    /// エンコーダ情報のInterface
    /// </summary>
    public interface IEncoderInfo
    {
        /// <summary>
        /// Encoder Version
        /// </summary>
        int EncoderId { get; }


        /// <summary>
        /// Encoder Status
        /// </summary>
        int Status { get; }


        /// <summary>
        /// Single Turn Position
        /// </summary>
        int SingleTurn { get; }


        /// <summary>
        /// Multi Turn Position
        /// </summary>
        int MultiTurn { get; }


        /// <summary>
        /// Resolution Number
        /// </summary>
        int ResolutionNum { get; }


        /// <summary>
        /// リゾルバ分解能
        /// </summary>
        string Resolution { get; }


        /// <summary>
        /// データが設定されているかどうか
        /// </summary>
        bool IsHaveData { get; }


        /// <summary>
        /// Update Value
        /// </summary>
        void Update();


        /// <summary>
        /// 分解能の状態Setter(比較用)
        /// </summary>
        /// <param name="resolutionNum">分解能</param>
        void SetResolutionNum(int resolutionNum);
    }
}
