/*
 * Builds and parses a command that requests up to 26 parameters by ID and returns each one's
 * value, limits and attribute. The constructor fixes the requested IDs. GetDataSection encodes
 * them at two bytes per slot. SetDataSection rebuilds Parameter objects from 16-byte records after
 * a successful Result, and DummyResponse builds a complete simulated reply from an edited device's
 * settings. Unused slots hold DefaultId, which the parsing and the simulated reply both treat as
 * empty.
 */
#region Using Directives

using SampleProject.Model;
using SampleProject.Model.Logs;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;

using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Properties;

#endregion

namespace SampleProject.Drivers.WELVAREX7.A7Command.C7Model
{
	/// <summary>
	/// ラップアラウンドコマンド パラメータ情報抜粋要求 
	/// </summary>
	public class ComC7ReadObjectParameters: A7CommandBase
	{
		/// <summary>パラメータの数</summary>
		private const int Parameters = 26;
		/// <summary>空白値</summary>
		private const int DefaultId = 255255000;

		/// <summary>レスポンス 返却対象パラメータリスト(26)</summary>
		public int[] TargetParameterIdList { get; private set; } =
			Enumerable.Repeat(DefaultId, Parameters).ToArray();

		/// <summary>決められている 返却対象パラメータリスト(26)</summary>
		public Parameter[] ResultParameterList { get; private set; }
		= new Parameter[Parameters];

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="objectParameterIdList">パラメータ構造体リスト</param>
		public ComC7ReadObjectParameters(List<int> objectParameterIdList) 
			: base(8, 
				  12, 
				  58)
		{
			if (objectParameterIdList == null)
				return;
			//　使わなかったところは空白埋める
			int len = Math.Min(objectParameterIdList.Count, TargetParameterIdList.Length);
			// Only the first 26 IDs are copied. With 3 IDs, slots 3 to 25 stay at DefaultId, and a
			// null list leaves all of them there.
			for (int i = 0; i < len; i++)
			{
				TargetParameterIdList[i] = objectParameterIdList[i];
			}
		}
		
		/// <summary>
		/// データ領域
		/// パラメータ分類・番号の繰り返し
		/// </summary>
		/// <returns>データ領域</returns>
		public override byte[] GetDataSection()
		{
			byte[] data = new byte[SendDataSize];
			for (int i = 0; i < Parameters; i++)
			{
				// Slot i fills bytes 2i and 2i+1, classification then number, so 26 slots use
				// bytes 0 to 51.
				data[i * 2] = (byte)Parameter.GetAnssrotment(this.TargetParameterIdList[i]);
				data[i * 2 + 1] = (byte)Parameter.GetNo(this.TargetParameterIdList[i]);
			}
			return data;
		}

		/// <summary>
		/// データ領域
		/// このデータから返却対象パラメータリストを作る
		/// </summary>
		/// <param name="data">データ領域</param>
		/// <returns>設定の成否</returns>
		public override bool SetDataSection(byte[] data)
		{
			if (this.Result != CommandResult.Success)
				return false;
			for (int i = 0; i < Parameters; i++)
			{
				// Record i is data[16i..16i+15]: two ID bytes, Int32 fields at offsets 2, 6 and
				// 10, and a UInt16 at 14. This is the layout DummyResponse writes after its 9-byte
				// header, so data needs at least 416 bytes.
				int paramId = Parameter.GetId(data[i * 16 + 0],
											  data[i * 16 + 1]);
				if (paramId == DefaultId)
				{
					this.ResultParameterList[i] = null;
				}
				else
				{
					// Only the ID and the fields at offsets 6, 10, 2 and 14 come from the device;
					// every other argument is a fixed value.
					Parameter outParam = new Parameter(paramId,
							-1,
							-1,
							-1,
							0,
							Resources.ForManufacturerUse,
							"-",
							string.Empty,
							"-",
							BitConverter.ToInt32(data, i * 16 + 6),
							BitConverter.ToInt32(data, i * 16 + 10),
							BitConverter.ToInt32(data, i * 16 + 2),
							BitConverter.ToUInt16(data, i * 16 + 14),
							0,
							Resources.ForManufacturerUse,
							string.Empty,
							1.0,
							0,
							0,
							0,
							0,
							0,
							0,
							0,
							1,
							0,
							1,
							0,
							0,
							0,
							0,
							0,
							0,
							0,
							string.Empty, 0, 0);

					this.ResultParameterList[i] = outParam;
				}
			}
			return true;
		}

		/// <summary>
		/// レスポンス空間作成
		/// パラメータは設定画面から持ってくる
		/// </summary>
		/// <param name="serialNo">トライアルドライブシリアルナンバー</param>
		/// <param name="productNo">トライアルドライブ型名</param>
		/// <returns>レスポンス用のバイト配列</returns>
		public override byte[] DummyResponse(string productNo, string serialNo)
		{
			List<Parameter> settingParameters = WelvarexManager.Instance.EditDevices.Where(
				x => x.ProductNo == productNo && x.SerialNo == serialNo)
				.FirstOrDefault().Childs[0].SettingParameters;
			Parameter[] caches = new Parameter[Parameters];
			for (int i = 0; i < this.TargetParameterIdList.Count(); i++)
			{
				// An ID absent from the settings leaves a null entry, which the record loop below
				// reports as an error.
				if (TargetParameterIdList[i] != DefaultId)
					caches[i] = settingParameters.Where(x => x.Id == TargetParameterIdList[i]).FirstOrDefault();
			}

			// 9 header bytes plus 26 records of 16 bytes plus 2 trailing bytes give 427 bytes.
			byte[] res = new byte[9 + Parameters * 16 + 2];
			res[0] = 0xff;
			res[1] = (byte)TargetMotorNo;
			res[2] = 0x0e;
			res[3] = 0xa7;
			res[4] = 0x01;
			//通信モード
			res[5] = this.CommandMode;
			//処理区分
			res[6] = this.CommandKind;
			//コマンド固有のコマンドＩＤ
			res[7] = 0xff;
			res[8] = 0xff;

			bool isError = false;
			for (int i = 0; i < this.TargetParameterIdList.Length; i++)
			{
				int offset = 9 + i * 16;
				//パラメータ情報
				if (this.TargetParameterIdList[i] == DefaultId)
				{
					//空白パラメータ
					res[offset] = 255;
					res[offset + 1] = 255;
					for (int j = 2; j < 16; j++)
					{
						res[offset + j] = 0;
					}
				}
				else
				{
					//パラメータ番号
					res[offset] = (byte)Parameter.GetAnssrotment(TargetParameterIdList[i]);
					res[offset + 1] = (byte)Parameter.GetNo(TargetParameterIdList[i]);
					if (caches[i] == null)
					{
						// The ID bytes are kept and the data is zeroed, and the flag sets the
						// trailing error code.
						isError = true;
						for (int j = 2; j < 16; j++)
						{
							res[offset + j] = 0;
						}
					}
					else
					{
						//設定値
						byte[] value = BitConverter.GetBytes((int)caches[i].Value);
						//下限値
						byte[] min = BitConverter.GetBytes((int)caches[i].Min);
						//上限値
						byte[] max = BitConverter.GetBytes((int)caches[i].Max);
						for (int j = 0; j < 4; j++)
						{
							// Value, min and max are cast to int and laid out at offsets 2, 6 and
							// 10, where SetDataSection reads them.
							res[offset + 2 + j] = value[j];
							res[offset + 6 + j] = min[j];
							res[offset + 10 + j] = max[j];
						}
						//属性
						byte[] att = BitConverter.GetBytes((Int16)(byte)caches[i].Attribute);
						// Casting to byte keeps only Attribute's low eight bits, so one of the two
						// bytes is always zero.
						res[offset + 14] = att[0];
						res[offset + 15] = att[1];
					}
				}
			}
			//異常コード
			res[res.Length - 2] = isError ? (byte)0x84
				: (byte)0;

			res[res.Length - 1] = 0;

			return res;
		}
	}
}
