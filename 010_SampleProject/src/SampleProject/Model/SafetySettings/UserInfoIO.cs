/*
 * Loads and saves the safety user list as a three-column CSV of Id, role number and password, kept
 * under the user's roaming application-data folder. Reading builds fresh UserInfo objects from the
 * file. Writing takes the list held by PanatermManager.Instance and replaces the whole file with
 * it.
 */
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace SampleProject.Model.SafetySettings
{
	// CSV読み書き機能
	public class UserInfoIO
	{
		// ファイル名の設定
		private static readonly string FileName = "users.csv";
		private static readonly string FilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvolin Industry", "PANATERM V7", FileName);
		private const string HeaderID = "user_id";
		private const string HeaderRole = "role";
		private const string HeaderPassword = "password";

        private static UserInfo userInfo = new UserInfo();
        
		/// <summary>
		/// ユーザ情報ファイルを読み込む
		/// </summary>
		public static List<UserInfo> ReadUserInfoFileData()
		{
			var infos = new List<UserInfo>();

			if (File.Exists(FilePath))
			{
				using (var sr = new StreamReader(FilePath))
				{
					while (!sr.EndOfStream)
					{
						var line = sr.ReadLine();

						//　空行のスキップ
						if (string.IsNullOrWhiteSpace(line))
							continue;

						var colls = line.Split(',');

						// １列目がHeaderIDでない場合のみ格納する
						if (colls.Length >= 3 && colls[0].Trim() != HeaderID)
						{
                            SafetyRole role;

                            // 入力されたデータが数値かどうか
                            if (int.TryParse(colls[1].Trim(), out int roleValue) == true &&
                                Enum.IsDefined(typeof(SafetyRole), roleValue) == true)
                            {
                                role = (SafetyRole)roleValue;
                            }
                            else
                            {
                                // 無効の場合，その他作業者にする
                                role = SafetyRole.Worker;
                            }
                            
							infos.Add(
							new UserInfo
							{
								UserId = colls[0].Trim(),
								UserRole = role,
								UserPassword = colls[2].Trim()
							});
						}

					}
				
                }
			}

			// A missing file yields an empty list, not null.
			return infos;
		}

		/// <summary>
		/// ユーザ情報ファイルを書き込む
		/// </summary>
		public static bool WriteUserInfoFileData()
		{
			// Creates the folder first so that a first save does not fail. The file is
			// overwritten, not appended to, and the method returns true whenever writing finishes.
			Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
			// Encoding.UTF8 writes a byte order mark, which StreamReader's default detection skips
			// on read, so the header's first column still compares equal to HeaderID.
			var writer = new StreamWriter(FilePath, false, Encoding.UTF8);

			var infos = PanatermManager.Instance.SafetyUserInfos;

            writer.WriteLine($"{HeaderID},{HeaderRole},{HeaderPassword}");

            foreach (var info in infos)
            {
                int roleValue = (int)info.UserRole;
                writer.WriteLine($"{info.UserId},{roleValue},{info.UserPassword}");
            }

			writer.Close();

			return true;
		}

	}
}
