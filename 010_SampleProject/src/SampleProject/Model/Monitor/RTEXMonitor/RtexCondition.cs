namespace SampleProject.Model.Monitor.RTEXMonitor
{
	/// <summary>
	/// Trigger settings for the network log; SaveRtexFile writes them as the RTEX COND line and
	/// LoadRtexFile reads them back.
	/// </summary>
	public class RtexCondition
	{
		/// <summary>
		/// トリガ条件
		/// </summary>
		public bool IsUseTrigger { get; set; }
		/// <summary>
		/// データ判断選択
		/// </summary>
		public bool IsDataTypeRecv { get; set; }
		/// <summary>
		/// データ判断バイト番号
		/// </summary>
		public int JudgeByte { get; set; }
		/// <summary>
		/// データ判断マスク
		/// </summary>
		public string JudgeByteMask { get; set; }
		/// <summary>
		/// データ判断条件
		/// </summary>
		public string JudgeCondition { get; set; }
		/// <summary>
		/// 継続指令長
		/// </summary>
		public int JudgeAfterDataNum { get; set; }
	}
}
