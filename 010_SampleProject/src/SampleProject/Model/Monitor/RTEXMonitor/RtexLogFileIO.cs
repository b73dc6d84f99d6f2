/*
 * Saves an RTEX monitoring session as text and loads it back. A saved file holds header comment
 * lines, one "RTEX COND" settings line, the communication log lines and a comment trailer. Loading
 * skips lines that start with '#', turns each line containing both "Recv : " and "Send : " into a
 * pair of equal-length byte arrays, and collects the numbers after "RTEX COND". The loaded data
 * must then have six in-range condition values and exactly 128 frames in 32-byte mode, or 256
 * otherwise.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Utility;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;

namespace SampleProject.Model.Monitor.RTEXMonitor
{
	public class RtexLogFileIO
	{

		#region 定数
		private const string FileIOSeparatorLine = "#----------------------------------------------";
		private const string FileCsvEnd2 = "CSV END,,,";
		#endregion

		#region パブリック検索メソッド

		/// <summary>
		/// Builds the whole file in memory and writes it, so an existing file is replaced.
		/// Errors come back through exception with a false result.
		/// </summary>
		public static bool SaveRtexFile(
			string filePath,
			DateTime measurementDate,
			ServoAmp amp,
			RtexCondition condition,
			ObservableCollection<string> measurementLog,
			out Exception exception)
		{
			// exception stays null on success, so callers can check either it or the return value.
			exception = null;
			try
			{
				var stringBuilder = new StringBuilder();
				stringBuilder.AppendLine(FileIOHelper.CreateToolVersionInfo());
				// In a custom format, '/' and ':' are replaced by the current culture's date and
				// time separators.
				stringBuilder.AppendLine("#Date and Time :" + measurementDate.ToString("MM/dd/yyyy HH:mm:ss"));
				var ampVersionInfo = FileIOHelper.CreateAmpVersionInfo(amp.VersionInfo);
				foreach (var info in ampVersionInfo)
				{
					stringBuilder.AppendLine(info);
				}
				stringBuilder.AppendLine(string.Empty);
				// LoadRtexFile reads this line back as its six condition values.
				var settingData = CreateSettingDataList(condition);
				foreach (var data in settingData)
				{
					stringBuilder.AppendLine(data);
				}
				stringBuilder.AppendLine(string.Empty);
				// Only lines containing both "Recv : " and "Send : " are read back as frames, so
				// these lines must keep that form to reload.
				foreach (var log in measurementLog)
				{
					stringBuilder.AppendLine(log);
				}
				stringBuilder.AppendLine(string.Empty);
				stringBuilder.AppendLine(FileIOSeparatorLine);
				var myFile = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
				stringBuilder.AppendLine(string.Format("#{0}, {1}, {2},", myFile.OriginalFilename, myFile.FileVersion, File.GetLastWriteTime(Assembly.GetExecutingAssembly().Location)));
				stringBuilder.AppendLine(FileIOSeparatorLine);
				// Lines starting with '#' and this end marker are both ignored by LoadRtexFile,
				// because neither is a frame line nor an "RTEX COND" line.
				stringBuilder.AppendLine(FileCsvEnd2);

				File.WriteAllText(filePath, stringBuilder.ToString());
			}
			catch (Exception e)
			{
				exception = e;
				return false;
			}

			return true;
		}

		/// <summary>
		/// The out collections are created before the try, so callers get empty lists even when
		/// loading fails. The return value names the first check that failed.
		/// </summary>
		public static FileLoadResult LoadRtexFile(string filePath, bool is32Byte, out ObservableCollection<string> fileCommunicationLogs, out List<byte[]> recvLog, out List<byte[]> sendLog, out List<int> conditions)
		{
			fileCommunicationLogs = new ObservableCollection<string>();
			recvLog = new List<byte[]>();
			sendLog = new List<byte[]>();
			conditions = new List<int>();

			try
			{
				using (var sr = new StreamReader(filePath))
				{
					string line;
					while ((line = sr.ReadLine()) != null)
					{
						//#から始まる行はコメント行
						if (line.IndexOf("#") == 0) continue;

						var lineDatas = line.Split(',');
						// 通信データかどうか判定
						if(line.Contains("Recv : ") && line.Contains("Send : "))
						{
							fileCommunicationLogs.Add(line);
							// Everything before the first "Send" is the receive part, still
							// carrying its "Recv : " prefix, which is removed below.
							var sendIndex = line.IndexOf("Send");
							var recvStringArray = line.Substring(0, sendIndex);
							var sendStringArray = line.Substring(sendIndex);

							// 通信データが存在しない場合はスキップ
							if (string.IsNullOrEmpty(recvStringArray) || string.IsNullOrEmpty(sendStringArray)) continue;

							// For example, "Recv : 01,02,...,0F,10, " splits into the hex values
							// plus blank trailing entries, and those blanks are removed next.
							var realRecvStr = recvStringArray.Replace("Recv : ", string.Empty).Split(',').ToList();
							var realSendStr = sendStringArray.Replace("Send : ", string.Empty).Split(',').ToList();

							// 空文字が混じる可能性があるため削除
							realRecvStr.RemoveAll((v) => string.IsNullOrWhiteSpace(v));
							realSendStr.RemoveAll((v) => string.IsNullOrWhiteSpace(v));

							// 通信データが32バイトの場合
							if (realRecvStr.Count == 16 && realSendStr.Count == 16)
							{
								var recvDatas = new byte[16];
								var sendDatas = new byte[16];
								for (int i = 0; i < 16; i++)
								{
									// Convert.ToByte with base 16 throws on text that isn't hex or
									// on values above FF. The general catch turns that into
									// AnotherError.
									recvDatas[i] = Convert.ToByte(realRecvStr[i], 16);
									sendDatas[i] = Convert.ToByte(realSendStr[i], 16);
								}
								recvLog.Add(recvDatas);
								sendLog.Add(sendDatas);
							}
							// 通信データが64バイトの場合
							else if (realRecvStr.Count == 32 && realSendStr.Count == 32)
							{
								var recvDatas = new byte[32];
								var sendDatas = new byte[32];
								for (int i = 0; i < 32; i++)
								{
									recvDatas[i] = Convert.ToByte(realRecvStr[i], 16);
									sendDatas[i] = Convert.ToByte(realSendStr[i], 16);
								}
								recvLog.Add(recvDatas);
								sendLog.Add(sendDatas);
							}
						}
						//通信データ以外は設定
						else
						{
							// The values are parsed as decimal. A non-numeric value throws and
							// ends in AnotherError. A second "RTEX COND" line would add to the
							// same list and fail the count of 6.
							if (lineDatas[0] == "RTEX COND")
							{
								for (int i = 1; i < lineDatas.Length; i++)
								{
									conditions.Add(Convert.ToInt32(lineDatas[i]));
								}
							}
						}
					}
				}
			}
			catch (UnauthorizedAccessException e)
			{
				// This catch must come before the general Exception catch, because C# does not
				// allow a more specific catch after a general one.
				P7Log.Print(P7LogTypes.Exception, "アクセス権限エラー StackTrace:" + e.StackTrace + "\nMessage:" + e.Message, 1);
				return FileLoadResult.AcessDeniedError;
			}
			catch (Exception e)
			{
				P7Log.Print(P7LogTypes.Exception, "ファイルロードエラー StackTrace:" + e.StackTrace + "\nMessage:" + e.Message, 1);
				return FileLoadResult.AnotherError;
			}

			// The six values follow the order CreateSettingDataList writes: trigger flag,
			// data-type flag, judge byte, mask, condition, and after-data count.
			if (conditions.Count != 6)
			{
				return FileLoadResult.AnotherError;
			}
			// Both flags must be 0 or 1, the judge byte 0 to 15, and the rest 0 to 255. A mask
			// saved from "1FF" is written as 511, so that file fails here.
			if(!(conditions[0] == 1 || conditions[0] == 0) || !(conditions[1] == 1 || conditions[1] == 0)
				|| !(conditions[2] >= 0 && conditions[2] < 16) || !(conditions[3] >= 0 && conditions[3] < 256)
				|| !(conditions[4] >= 0 && conditions[4] < 256) || !(conditions[5] >= 0 && conditions[5] < 256))
			{
				return FileLoadResult.AnotherError;
			}
			// In 32-byte mode exactly 128 frames are needed. A count of 256 in any of the three is
			// reported as a file from the other byte mode; the else branch does the reverse.
			if (is32Byte)
			{
				if(fileCommunicationLogs.Count == 256 || recvLog.Count == 256 || sendLog.Count == 256)
				{
					return FileLoadResult.AnotherByteModeFileError;
				}
				if (fileCommunicationLogs.Count < 128 || recvLog.Count < 128 || sendLog.Count < 128)
				{
					return FileLoadResult.AnotherError;
				}
				if (fileCommunicationLogs.Count > 128 || recvLog.Count > 128 || sendLog.Count > 128)
				{
					return FileLoadResult.AnotherError;
				}
			}
			else
			{
				if (fileCommunicationLogs.Count == 128 || recvLog.Count == 128 || sendLog.Count == 128)
				{
					return FileLoadResult.AnotherByteModeFileError;
				}
				if (fileCommunicationLogs.Count < 256 || recvLog.Count < 256 || sendLog.Count < 256)
				{
					return FileLoadResult.AnotherError;
				}
				if (fileCommunicationLogs.Count > 256 || recvLog.Count > 256 || sendLog.Count > 256)
				{
					return FileLoadResult.AnotherError;
				}
			}
			return FileLoadResult.Success;
		}
		#endregion

		#region プライベートメソッド
		
		

		/// <summary>
		/// Mask and condition are parsed from hex text and written in decimal, while the other
		/// values are written as they are. For example, trigger on, send data, byte 3, mask "FF",
		/// condition "10" and count 4 give "RTEX COND,1,0,3,255,16,4". Text that isn't hex throws,
		/// and SaveRtexFile turns that into a false result.
		/// </summary>
		private static List<string> CreateSettingDataList(RtexCondition condition)
		{
			var result = new List<string>();
			var mask = Convert.ToInt32(condition.JudgeByteMask, 16);

			var commandStr = "RTEX COND,";
			commandStr += "{0},".Replace("{0}", condition.IsUseTrigger ? "1" : "0");
			commandStr += "{0},".Replace("{0}", condition.IsDataTypeRecv ? "1" : "0");
			commandStr += "{0},".Replace("{0}", condition.JudgeByte.ToString());
			commandStr += "{0},".Replace("{0}", Convert.ToInt32(condition.JudgeByteMask, 16).ToString());
			commandStr += "{0},".Replace("{0}", Convert.ToInt32(condition.JudgeCondition, 16).ToString());
			commandStr += "{0}".Replace("{0}", condition.JudgeAfterDataNum.ToString());
			result.Add(commandStr);
			return result;
		}
		#endregion

		#region 列挙型

		public enum FileLoadResult
		{
			Success = 0,
			NonProductNoError,
			AcessDeniedError,
			AnotherByteModeFileError,
			AnotherError,
		}
		#endregion
	}
}
