/*
 * Holds one monitor pin's display flags and command bit settings. An instance is filled either
 * from a MonitorEntity row, where integer flags become booleans, or by copying another
 * MonitorPinInfo.
 */
using SampleProject.Model.Entity;
using SampleProject.Types.Enums;

namespace SampleProject.Model.Monitor
{
	public class MonitorPinInfo
	{
		/// <summary>
		/// ID
		/// </summary>
		public int Id { get; set; }

		/// <summary>
		/// 種別
		/// </summary>
		public MonitorItemType Type { get; set; }

		/// <summary>
		/// 名称
		/// </summary>
		public string Name { get; set; }

		/// <summary>
		/// 信号ニックネーム
		/// </summary>
		public string SignalNickName { get; set; }

		/// <summary>
		/// 単位
		/// </summary>
		public string Unit { get; set; }

		/// <summary>
		/// 拡大率
		/// </summary>
		public double Scaling { get; set; }
		
		/// <summary>
		/// ピン番号
		/// </summary>
		public int PinNo { get; set; }

		/// <summary>
		/// ピン番号(モニタページでの名前)
		/// </summary>
		public int MonitorPin => this.PinNo;

		/// <summary>
		/// コマンド2F 変数番号のサブ番号(この版のデータには無く、0)
		/// </summary>
		public int Command2FVarNoSubNo { get; set; }
		
		/// <summary>
		/// 位置表示設定
		/// </summary>
		public bool IsEnablePosition { get; set; }

		/// <summary>
		/// 速度表示設定
		/// </summary>
		public bool IsEnableSpeed { get; set; }

		/// <summary>
		/// トルク表示設定
		/// </summary>
		public bool IsEnableTorque { get; set; }
		
		/// <summary>
		/// 入出力設定 BOOL値：1
		/// </summary>
		public bool IsInput { get; set; }
		
		/// <summary>
		/// コマンド2F{変数番号}
		/// </summary>
		public int Command2FVarNo { get; set; }

		/// <summary>
		/// コマンド2F{config.X3表示選択}:物理信号のビットパターン	0x0～F （x 10[進数]）
		/// </summary>
		public int Command2FX3PhysicalSignalBit { get; set; }

		/// <summary>
		/// コマンド2F{config.比例制御指令選択}:拡張論理信号のビットパターン 0x0～FF （x 10[進数]）
		/// </summary>
		public int Command2FLogicalSignalBit { get; set; }		
		
		/// <summary>
		/// コマンド33{機能設定=0x06}:物理信号のビットパターン 0x0～F（x 10[進数]）
		/// </summary>
		public int Command33PhysicalSignalBit { get; set; }

		/// <summary>
		/// コマンド33{機能設定=0x06}:拡張論理信号のビットパターン 0x0～F（x 10[進数]）
		/// </summary>
		public int Command33LogicalSignalBit { get; set; }

		/// <summary>
		/// 利用可否
		/// </summary>
		public bool IsEnable { get; set; }

		/// <summary>
		/// All values stay at their defaults. In every constructor here Command2FVarNoSubNo stays
		/// 0, because none of them assigns it.
		/// </summary>
		public MonitorPinInfo()
		{

		}

		/// <summary>
		/// Maps a stored row onto this object. Each integer flag becomes true only when it equals
		/// 1, so a stored value of 2 or -1 reads as false.
		/// </summary>
		public MonitorPinInfo(MonitorEntity source)
		{
			this.Id = source.Id;
			// The value passes through byte before the enum cast, so in the default unchecked
			// context only its low 8 bits reach MonitorItemType.
			this.Type = (MonitorItemType)((byte)source.Type);
			this.Name = source.Name;
			this.SignalNickName = source.SignalNickName;
			this.Unit = source.Unit;
			this.Scaling = source.Scaling;
			this.PinNo = source.PinNo;
			this.IsEnablePosition = source.IsEnablePosition == 1 ? true : false;
			this.IsEnableSpeed = source.IsEnableSpeed == 1 ? true : false;
			this.IsEnableTorque = source.IsEnableTorque == 1 ? true : false;
			this.IsInput = source.IsInput == 1 ? true : false;
			this.Command2FVarNo = source.Command2FVarNo;
			this.Command2FX3PhysicalSignalBit = source.Command2FX3PhysicalSignalBit;
			this.Command2FLogicalSignalBit = source.Command2FLogicalSignalBit;
			this.Command33PhysicalSignalBit = source.Command33PhysicalSignalBit;
			this.Command33LogicalSignalBit = source.Command33LogicalSignalBit;
			this.IsEnable = source.IsEnable == 1 ? true : false;
		}

		/// <summary>
		/// Copies every assigned property except Command2FVarNoSubNo, so the copy's sub number is 0
		/// even when the source's is not. Strings are shared, not duplicated.
		/// </summary>
		public MonitorPinInfo(MonitorPinInfo source)
		{
			this.Id = source.Id;
			this.Type = source.Type;
			this.Name = source.Name;
			this.SignalNickName = source.SignalNickName;
			this.Unit = source.Unit;
			this.Scaling = source.Scaling;
			this.PinNo = source.PinNo;
			this.IsEnablePosition = source.IsEnablePosition;
			this.IsEnableSpeed = source.IsEnableSpeed;
			this.IsEnableTorque = source.IsEnableTorque;
			this.IsInput = source.IsInput;
			this.Command2FVarNo = source.Command2FVarNo;
			this.Command2FX3PhysicalSignalBit = source.Command2FX3PhysicalSignalBit;
			this.Command2FLogicalSignalBit = source.Command2FLogicalSignalBit;
			this.Command33PhysicalSignalBit = source.Command33PhysicalSignalBit;
			this.Command33LogicalSignalBit = source.Command33LogicalSignalBit;
			this.IsEnable =source.IsEnable;
		}
	}
}
