/*
 * Stores one AI tuning trial in its own directory: a result.json holding the data-member fields
 * and one wgd7 waveform file per sample. Save writes the JSON first, then converts each sample
 * with its position into a file record; Load reads the waveform files back into Datas ordered by
 * drive count. Datas is not a data member, so it is never part of result.json and is only filled
 * by Load or by callers. The static tables pick which servo parameters must be recorded for each
 * tuning purpose, and SetMustParams copies their live values from the amplifier into the last
 * sample.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using SampleProject.Model.WaveGraphic;
using SampleProject.Utility;

namespace SampleProject.Model.AITuning
{
	// P.30 5.4 基本パラメータを調整するときの必須パラメータ
	[DataContract]
	public class AITuningResult
	{
		/// <summary>
		/// Samples for this trial; Load, UnLoad and the deserialization hook reset it, and Save()
		/// writes it.
		/// </summary>
		public List<AITuningSampleData> Datas { get; private set; } = new List<AITuningSampleData>();


		/// <summary>
		/// Depends on TrialNumber, so changing the trial number points Save and Load at a different
		/// directory, e.g. trial 4 uses ...\AitunigTemp\Results\4.
		/// </summary>
		public string SaveDir
		{
			get
			{
				return System.IO.Path.Combine(AppPath.Instance.AppDataBasePath, "AitunigTemp",
																"Results", this.TrialNumber + "");
			}
		}

		[DataMember(Name = "trial_number")]
		public int TrialNumber { get; set; }

		[DataMember(Name = "calculated_total_motion_num")]
		public int TotalMotionNumber { get; set; }


		[DataMember(Name = "evaluation_value")]
		public double EvaluationValue { get; set; }

		[DataMember(Name = "best_evaluation_value")]
		public double BestEvaluationValue { get; set; }

		[DataMember(Name = "not_best_trial_flag")]
		public bool NotBestTrialFlag { get; set; }

		[DataMember(Name = "best_trial_num")]
		public int? BestTrialNumber { get; set; }

		/// <summary>
		/// Purposes without an entry in MustParams fall back to the position list. The returned
		/// list is the shared static instance, not a copy, so changing it changes it for every
		/// later caller.
		/// </summary>
		public static List<int> GetMustParams(Model.AITuning.PurposeTypeEnum purpose)
		{
			List<int> value;
			if (MustParams.TryGetValue(purpose, out value) == true)
			{
				return value;
			}
			else
			{
				return MustParamsForPosition;
			}
		}

		/// <summary>
		/// Built from pairs passed to Parameter.GetId; the list is shorter than the position list.
		/// </summary>
		static readonly List<int> MustParamsForDetail = new List<int>()
		{
			// 性能モニタパラメータ
			SampleProject.Model.ParameterSettings.Parameter.GetId(0, 27),	//高解像位置モニタ偏差パルス下位
			// 初級パラメータ
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,1),	//許容入力周波数選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,0),
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,2),	//制御モード選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,4),	//トルク指令入力
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,5),	//速度設定内外部切り替え
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,6),	//指令パルス入力禁止
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,7),	// 内部速度指令スムージング時定数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,9),	//加減速処理選択
			// 拡張設定
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,24),	// 位置極性設定
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,22),	// オートチューニングの作業レベル
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,48),  // 第1、第2ノッチ深さ選択
		};

		static readonly List<int> MustParamsForPosition = new List<int>()
		{
			// 性能モニタパラメータ
			SampleProject.Model.ParameterSettings.Parameter.GetId(0,27),	//高解像位置モニタ偏差パルス下位
			SampleProject.Model.ParameterSettings.Parameter.GetId(0,28),	//高解像位置モニタ偏差パルス上位
			// 初級パラメータ
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,0),
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,1),	//許容入力周波数選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,2),	//制御モード選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,4),	//トルク指令入力
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,5),	//速度設定内外部切り替え
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,6),	//指令パルス入力禁止
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,7),	// 内部速度指令スムージング時定数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,9),	//加減速処理選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,10),	// 第1速度検出フィルタ周波数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,12),	//第1トルク指令フィルタ周波数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,106),	//第1位置ループゲイン
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,107),	// 第1速度ループゲイン
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,108),	// 第1速度ループ積分時定数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,109),	// 第1速度検出フィルタ周波数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,110),	// 第1トルク指令フィルタ周波数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,111),	// 第2位置ループゲイン
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,112),	// 第2速度ループゲイン
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,113),	// 第2速度ループ積分時定数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,114),	// 第2速度検出フィルタ周波数
			SampleProject.Model.ParameterSettings.Parameter.GetId(1,115),	// 第2トルク指令フィルタ周波数
			// 中級パラメータ
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,14),	//位置指令スムージングフィルタ
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,15),	// 位置指令移動平均フィルタ
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,16),	//前向きゲイン
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,17),	// 前向き補償周波数
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,22),	// オートチューニングの作業レベル
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,23),	// 負荷変動オートチューニングの設定
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,27),	// 制御切替選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,28),	// 制御切替トリガレベル
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,53),	// 制振切替え条件
			SampleProject.Model.ParameterSettings.Parameter.GetId(2,54),	// 7次オブザーバ周波数設定
			// 拡張設定
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,23),	// 位置決め完了幅２
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,24),	// 位置極性設定
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,41),	// モデルモニタゲイン
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,50),  // 新振動モーションフィルタ補償動作  選択
			SampleProject.Model.ParameterSettings.Parameter.GetId(6,60),  // 位置指令ローパスフィルタ時定数
		};

		/// <summary>
		/// Only Detail and Locationg are mapped; Locationg uses the same list as the fallback in
		/// GetMustParams.
		/// </summary>
		static readonly Dictionary<Model.AITuning.PurposeTypeEnum, List<int>> MustParams = new Dictionary<PurposeTypeEnum, List<int>>()
		{
			{ PurposeTypeEnum.Detail, MustParamsForDetail },
			{ PurposeTypeEnum.Locationg, MustParamsForPosition },
		};


		/// <summary>
		/// A false result from the JSON dump throws IOException before any waveform file is
		/// written. A null updateDatas throws at Select only after result.json is already on disk.
		/// </summary>
		public void Save(List<AITuningSampleData> updateDatas)
		{
			// 計測対象一式保存
			if (System.IO.Directory.Exists(SaveDir) == false)
			{
				System.IO.Directory.CreateDirectory(SaveDir);
			}
			if (JsonHelper.JsonFileDumps<AITuningResult>(this, System.IO.Path.Combine(SaveDir, "result.json"), true) == false)
			{
				throw new System.IO.IOException("JsonFileDumps is Error");
			}

			// The list position becomes part of each file name, so the order of updateDatas
			// decides the leading number.
			var datas = updateDatas.Select((s, i) => CreateWgdData(s, i)).ToList();
			SampleProject.Model.WaveGraphic.WgdFileIO.SaveWgd7File(AICoreSentinel.Instance.Target, SaveDir, datas, true);
		}

		public void Save()
		{
			Save(Datas);
		}

		/// <summary>
		/// Leaves Datas empty when the trial directory does not exist, instead of failing.
		/// </summary>
		public void Load()
		{
			if (Datas == null)
			{
				Datas = new List<AITuningSampleData>();
			}
			else
			{
				Datas.Clear();
			}

			if (System.IO.Directory.Exists(SaveDir) == false)
			{
				return;
			}

			// Keeps only files whose names contain three dash-separated number groups followed by
			// .wgd7, the shape GetSaveFileName produces; result.json and other files are skipped.
			var files = System.IO.Directory.GetFiles(SaveDir).Where(path => System.Text.RegularExpressions.Regex.IsMatch(System.IO.Path.GetFileName(path), @"[0-9]+-[0-9]+-[0-9]+\.wgd7")).ToList();
			var wgds = new List<AITuningSampleData>();
			foreach (var file in files)
			{
				// The first group, the save index, is ignored; e.g. "3-15-2.wgd7" gives moveCount
				// 15 and patternNo 2.
				var parse = System.IO.Path.GetFileNameWithoutExtension(file).Split('-');
				var order = new { moveCount = Int32.Parse(parse[1]), patternNo = Int32.Parse(parse[2]) };

				WaveGraphicData waveData;
				ViewModel.WaveGraphic.WaveGraphicMeasurementGraphItem.AxisRangeInfo axisRange;
				List<ViewModel.WaveGraphic.WaveGraphicMeasurementGraphItem.AxisRangeInfo> axisRanges;
				List<WaveGraphicParameter> parameters;
				double adEvaluationValue, adEvaluationStartTime;
				Model.WaveGraphic.WaveGraphFileViewState viewState;
				SampleProject.Model.WaveGraphic.WgdFileIO.LoadWgd7File(file, out waveData, out axisRange, out axisRanges, out parameters, out adEvaluationValue, out adEvaluationStartTime, out viewState);

				// Every loaded waveform is retagged as Other, whatever type it had when it was
				// saved.
				waveData.Type = WaveGraphicData.DataType.Other;

				wgds.Add(new AITuningSampleData() { PatternNo = order.patternNo, DriveTimes = order.moveCount, WaveData = waveData, EvaluationValue = adEvaluationValue, EvaluationStartTime = adEvaluationStartTime });
			}

			// Sorting by drive count restores the run order. OrderBy is stable, so samples with
			// equal counts keep the order GetFiles returned them in.
			foreach (var data in wgds.OrderBy(x => x.DriveTimes))
			{
				Datas.Add(data);
			}

		}

		public void UnLoad()
		{
			this.Datas?.Clear();
		}

		/// <summary>
		/// Returns false with no sample changed if the amplifier read fails.
		/// </summary>
		public bool SetMustParams(SampleProject.Model.Device.ServoAmp amp, PurposeTypeEnum purpose)
		{
			var ids = GetMustParams(purpose).ToArray();
			List<ParameterSettings.Parameter> currents = new List<ParameterSettings.Parameter>();
			ParameterSettings.Parameter[] temp;
			if (amp.ReadMultiParameters(ids, out temp) == true)
			{
				currents = temp.ToList();
			}
			else
			{
				// 読み込み失敗
				return false;
			}

			foreach (var param in currents)
			{
				// Requires Datas to be non-empty and the last sample to contain every required id:
				// Last throws InvalidOperationException on an empty list, and a missing id leaves
				// content null, so the assignment throws.
				var content = this.Datas.Last().WaveData.Parameters.Where(x => x.Id == param.Id).FirstOrDefault();
				content.Value = param.Value;
				content.DisplayValue = param.DisplayValue;
			}
			return true;
		}




		SampleProject.Model.WaveGraphic.WgdFileIO.Wgd7FileData CreateWgdData(AITuningSampleData sampleData, int idx)
		{
			return new WgdFileIO.Wgd7FileData()
			{
				FileName = GetSaveFileName(sampleData, idx),
				WaveData = sampleData.WaveData,
				EvaluationValue = sampleData.EvaluationValue,
				EvaluationStartTime = sampleData.EvaluationStartTime
			};
		}

		/// <summary>
		/// Index is zero-based, so the first file starts at 1, e.g. index 0, DriveTimes 5,
		/// PatternNo 2 gives "1-5-2"; no extension is added here.
		/// </summary>
		string GetSaveFileName(AITuningSampleData data, int index)
		{
			return $"{index + 1}-{data.DriveTimes}-{data.PatternNo}";
		}


		/// <summary> 復元前処理 </summary>
		[OnDeserializing]
		void OnDeserializing(StreamingContext context)
		{
			Datas = new List<AITuningSampleData>();
		}

		[OnDeserialized]
		void OnDeserialized(StreamingContext context)
		{
			// A file without best_trial_num comes back as -1 rather than null, so readers see an
			// int value after loading.
			if (BestTrialNumber == null)
			{
				BestTrialNumber = -1;
			}
		}
	}
}
