/*
 * Checks that an executable has a valid Authenticode signature from the expected signer, and
 * builds the launch settings for the AI tuning core process. Verify first asks Windows, through
 * IsAuthenticodeValid and WinVerifyTrust, whether the signature and its chain are valid. It then
 * loads the signer certificate and compares its subject and issuer common names with the two fixed
 * strings. GetAICoreProcessStartInfo targets the executable beside the running assembly. It passes
 * the shared work folder from AITuningTempPath, and files inside it, as Base64 arguments.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.RegularExpressions;
using SampleProject.Model.Logs;

namespace SampleProject.Model.AITuning
{
    public class AICoreVerifier
    {
        /// <summary>
        /// Compared with the subject CN only in its quoted form; the pattern in Verify expects
        /// quotes, which surround a CN whose text itself contains a comma.
        /// </summary>
        private static string companyName = "Lorvolin Industry Co., Ltd.";
        /// <summary>
        /// Compared with the issuer CN, which is read up to the first comma.
        /// </summary>
        private static string issuerName = "DigiCert Trusted G4 Code Signing RSA4096 SHA384 2021 CA1";

        /// <summary>
        ///     AIチューニング機能実行ファイル名
        /// </summary>
        public static string AICorePath
        {
            get
            {
                // Resolved from the running assembly's file, so the executable must sit in the
                // same folder; the current working directory plays no part.
                string directoryPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                string fileName = "opt_main.exe";
                return Path.Combine(directoryPath, fileName);
            }
        }

        /// <summary>
        ///     AIチューニング機能作業用フォルダパス
        /// </summary>
        public static string AITuningTempPath
        {
            // Shared by the -wd argument, the history-file path and the *.omt7 lookup in
            // GetAICoreProcessStartInfo.
            get { return Path.Combine(AppPath.Instance.AppDataBasePath, "AitunigTemp"); }
        }

        /// <summary>
        ///     ファイルがAIチューニング機能実行ファイルであるか検証
        /// </summary>
        /// <param name="filepath">検証ファイルパス</param>
        /// <returns>検証結果</returns>
        public static bool Verify(string filepath)
        {
            // Any exception from the native call or from loading the certificate is caught below,
            // so the method reports false instead of throwing.
            try
            {
                // Authenticode署名と証明書チェーンを検証
                if (!IsAuthenticodeValid(filepath))
                {
                    P7Log.Print(P7LogTypes.Abnormal, "対象のファイルの署名が無効", 1);
                    return false;
                }

                // For a signed executable this loads the signer certificate from the embedded
                // signature; an unsigned file throws and ends in the catch block.
                using (X509Certificate2 x509 = new X509Certificate2(filepath))
                {
                    if (x509 == null)
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "対象のファイルに署名がない", 1);
                        return false;
                    }

                    // 会社が一致するか確認
                    bool isIssue = companyName ==
                                   Regex.Match(x509.Subject, "CN=\"([^\"]+)\"").Groups[1].Value;

                    // 発行者が一致するか確認
                    bool isCorp = issuerName ==
                                  Regex.Match(x509.Issuer, "CN=([^,]+)").Groups[1].Value;

                    // Both names must match; a pattern that finds nothing yields an empty group,
                    // and that fails the comparison.
                    return isIssue && isCorp;
                }
            }
            catch (Exception)
            {
                // Every exception gets this same message, whatever its actual cause.
                P7Log.Print(P7LogTypes.Exception, "対象のファイルに署名がない", 1);
                return false;
            }
        }

        /// <summary>
        /// Returns 0 when the file is trusted for the given action, and a nonzero status code
        /// otherwise.
        /// </summary>
        [DllImport("wintrust.dll", CharSet = CharSet.Unicode)]
        private static extern int WinVerifyTrust(IntPtr hwnd, [In] ref Guid pgActionID, IntPtr pWVTData);

        /// <summary>
        ///     WinVerifyTrustでファイルのAuthenticode署名を検証
        /// </summary>
        private static bool IsAuthenticodeValid(string filepath)
        {
            // p is the pointer size: 8 in a 64-bit process, 4 in a 32-bit one. align rounds an
            // offset up to a multiple of p to reproduce native struct padding; for example,
            // align(36) is 40 when p is 8.
            int p = IntPtr.Size;
            Func<int, int> align = v => (v + p - 1) / p * p;

            // WINTRUST_FILE_INFO / WINTRUST_DATA のレイアウト
            int fileInfoSize = 4 * p;
            // The union pointer follows cbStruct, two pointers and three DWORDs: 3*8+12 = 36
            // rounds to 40 on 64-bit, and 3*4+12 = 24 on 32-bit.
            int fileOffset = align(3 * p + 12);
            // Offset of the state handle, which follows the union pointer and dwStateAction:
            // 40+8+4 = 52 rounds to 56 (32 on 32-bit). It only feeds the size calculation.
            int stateOffset = align(fileOffset + p + 4);
            // Adds the URL pointer, two DWORD fields and the last pointer: align(56+16+8)+8 = 88
            // bytes on 64-bit and align(32+8+8)+4 = 52 on 32-bit. This total is written into
            // cbStruct below.
            int dataSize = align(stateOffset + 2 * p + 8) + p;

            // WINTRUST_ACTION_GENERIC_VERIFY_V2
            Guid action = new Guid("00AAC56B-CD44-11d0-8CC2-00C04FC295EE");

            // All three unmanaged blocks are released in the finally block, even when
            // WinVerifyTrust fails or throws.
            IntPtr path = Marshal.StringToHGlobalUni(filepath);
            IntPtr fileInfo = Marshal.AllocHGlobal(fileInfoSize);
            IntPtr data = Marshal.AllocHGlobal(dataSize);
            try
            {
                // AllocHGlobal memory is not zeroed, so every field not written below must be
                // cleared here. dwStateAction left at zero means no state handle is opened that
                // would need closing.
                for (int i = 0; i < fileInfoSize; i++) Marshal.WriteByte(fileInfo, i, 0);
                for (int i = 0; i < dataSize; i++) Marshal.WriteByte(data, i, 0);

                Marshal.WriteInt32(fileInfo, 0, fileInfoSize);
                // Only the path is set; the file handle and the known-subject pointer stay zero.
                Marshal.WriteIntPtr(fileInfo, p, path);

                Marshal.WriteInt32(data, 0, dataSize);
                Marshal.WriteInt32(data, 3 * p, 2);      // WTD_UI_NONE
                Marshal.WriteInt32(data, 3 * p + 4, 0);  // WTD_REVOKE_NONE
                Marshal.WriteInt32(data, 3 * p + 8, 1);  // WTD_CHOICE_FILE
                // The union slot takes the file-info block, which matches the file choice written
                // just above.
                Marshal.WriteIntPtr(data, fileOffset, fileInfo);

                return WinVerifyTrust(IntPtr.Zero, ref action, data) == 0;
            }
            finally
            {
                Marshal.FreeHGlobal(data);
                Marshal.FreeHGlobal(fileInfo);
                Marshal.FreeHGlobal(path);
            }
        }

        /// <summary>
        ///     AIチューニング機能実行ファイル起動時に引数を取得する
        /// </summary>
        /// <param name="isContinue">継続時</param>
        /// <param name="isBreak">中止時使用ファイルか</param>
        /// <param name="purposeType">調整種類</param>
        /// <returns></returns>
        public static ProcessStartInfo GetAICoreProcessStartInfo(bool isContinue, bool isBreak,
            PurposeTypeEnum purposeType)
        {
            // base64変換処理作成
            Func<string, string> toBase64String =
                (str) => { return Convert.ToBase64String(Encoding.UTF8.GetBytes(str)); };

            // 引数を作成
            StringBuilder param = new StringBuilder();
            // The first option carries a trailing space and later ones a leading space. Paths are
            // the Base64 of their UTF-8 bytes, which contain no spaces or quotes, so they cannot
            // split the command line.
            param.Append("-pv 7 ");

            // 共通対応(データ格納パス)
            string dataFolderPath = AITuningTempPath;
            param.Append("-wd \"" + toBase64String(dataFolderPath) + "\"");

            // 継続または中止時
            if (isContinue)
            {
                // Example: isContinue true and isBreak false give -pv 7 -wd "<work folder>" -rbfp
                // "<work folder\pke\experimenttrial0.pke>", with both paths Base64-encoded.
                string filename = string.Empty;
                // isBreak picks the overwrite history file, and it only matters when isContinue is
                // true.
                if (isBreak)
                {
                    filename = "experiment_overwrite.pke";
                }
                else
                {
                    filename = "experimenttrial0.pke";
                }

                // 試験履歴ファイルパス
                string filepath = Path.Combine(AITuningTempPath, "pke", filename);
                // The history file's existence is not checked here; the path is passed as built.
                param.Append(" -rbfp \"" + toBase64String(filepath) + "\"");
            }

            // 調整箇所探索の場合
            if (purposeType == PurposeTypeEnum.Locationg)
            {
                // GetFiles throws if the work folder does not exist. When no *.omt7 file is
                // present, no -omtfp option is added.
                string[] omt7files = Directory.GetFiles(dataFolderPath, "*.omt7");
                // Only the first path returned by the listing is used; the listing has no
                // guaranteed order, so with several matches the chosen file is not fixed.
                for (int i = 0; i < omt7files.Length; i++)
                {
                    string filepath = omt7files[i];
                    param.Append(" -omtfp \"" + toBase64String(filepath) + "\"");
                    break;  // 1ファイルだけ指定して終了
                }
            }

            // Redirecting input and output requires UseShellExecute to be false; whoever starts
            // the process handles both streams.
            return new ProcessStartInfo(AICorePath, param.ToString())
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                CreateNoWindow = true
            };
        }
    }
}
