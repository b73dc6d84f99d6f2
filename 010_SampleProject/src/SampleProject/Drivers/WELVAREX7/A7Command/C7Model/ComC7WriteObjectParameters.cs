/*
 * Builds a command that writes up to 26 parameter values to a device. The constructor turns each
 * Parameter into classification and number bytes plus its value cast to int, and leaves unused
 * slots as 0xFF, 0xFF, 0. GetDataSection then lays the slots end to end.
 */
#region Using Directives

using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.ParameterSettings;
using System;
using System.Collections.Generic;
using System.Linq;

#endregion

namespace SampleProject.Drivers.WELVAREX7.A7Command.C7Model
{
	/// <summary>
	/// ラップアラウンドコマンド パラメータ情報設定要求 
	/// </summary>
	public class ComC7WriteObjectParameters: A7CommandBase
	{
		/// <summary>パラメータの数</summary>
		public const int Parameters = 26;

		/// <summary>パラメータ情報抜粋（分類・番号・設定値の繰り返し）</summary>
		public Tuple<byte, byte, int>[] TargetParameter { get; private set; } =
			Enumerable.Repeat(Tuple.Create((byte)0xff, (byte)0xff, 0x00), Parameters).ToArray();

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="target">targetはパラメータ構造体リスト</param>
		public ComC7WriteObjectParameters(List<Parameter> target)
			: base(8,
				  13,
				  162)
		{
			if (target == null)
				return;
			//使わないところはなにもしない
			int len = Math.Min(target.Count, TargetParameter.Length);
			for (int i = 0; i < len; i++)
			{
				Parameter param = target[i];
				// Only the first 26 parameters are taken, and each keeps just its ID bytes and its
				// int-cast value.
				TargetParameter[i] = Tuple.Create(
					(byte)Parameter.GetAnssrotment(param.Id),
					(byte)Parameter.GetNo(param.Id),
					(int)param.Value
				);
			}
		}

		/// <summary>
		/// データ領域
		/// パラメータ分類・番号・設定値の繰り返し
		/// </summary>
		/// <returns>データ領域</returns>
		public override byte[] GetDataSection()
		{
			byte[] data = new byte[SendDataSize];
			int j = 0;
			for (int i = 0; i < Parameters; i++)
			{
				Tuple<byte, byte, int> param = this.TargetParameter[i];
				data[j++] = param.Item1;
				data[j++] = param.Item2;
				// Each slot takes six bytes, two ID bytes then the Int32, so 26 slots fill bytes 0
				// to 155.
				byte[] val = BitConverter.GetBytes(param.Item3);
				Array.Copy(val, 0, data, j, val.Length);
				j += val.Length;
			}
			return data;
		}
	}
}
