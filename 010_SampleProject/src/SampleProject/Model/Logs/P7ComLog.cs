/*
 * Formats one slice of a communication buffer into a record of port, bound, command code and hex
 * data, and writes it to the communication log through P7Log as a Compulsion entry. An index or
 * length that fails the checks is logged as Abnormal, and nothing else is written. Unless
 * isAbnormal is set, the frame must also pass the target-command check in P7LogSettings before
 * anything is logged.
 */
using SampleProject.Utility;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SampleProject.Model.Logs
{
    /// <summary>
    /// 通信ログに出力します
    /// </summary>
    public class P7ComLog
    {
        /// <summary>
        /// ログとして出力する通信データを返却する
        /// 【フォーマット】
        /// ■ログタイプ: 公開通信送信 ■使用ポート: pd1 ■通信ボーレート: 1.5M
        /// ■コード: 40 ■data: 2c
        /// </summary>
        public static void Print(string port, ComBounds bound, byte[] datas, int index, int length, bool isAbnormal = false, int detailMode = 4)
        {
            var items = new Dictionary<string, string>();
            items.Add("port", port);
            items.Add("bound", bound.ToString());

            // Only an index past the last element is rejected here. For example, index 3 on a
            // 3-byte buffer stops the call before any filtering.
            if (index > datas.Length - 1)
            {
                P7Log.Print(P7LogTypes.Abnormal, string.Format("通信ログの指定インデクスが異常 index:{0}", index), 1);
                return;
            }
            // A zero or negative length is reported, and the method returns without writing a
            // communication record.
            if (length <= 0)
            {
                P7Log.Print(P7LogTypes.Abnormal, string.Format("通信ログの指定データ長が異常 length:{0}", length), 1);
                return;
            }

            // Abnormal frames skip the target-command filter, so they are logged whatever the log
            // settings say.
            if (!isAbnormal)
            {
                // ログ対象かどうかチェックし、対象でなければ出力しない
                if (!P7LogSettings.Instance.CheckLogTargetCommand(datas)) return;
            }

            // コードの取得
            string code = String.Empty;
            // The command code starts at byte 2. A frame shorter than 3 bytes is still logged,
            // with the code "non".
            if (datas.Length < 3)
            {
                P7Log.Print(P7LogTypes.Abnormal, "A6コマンドのコマンドコードが存在しない（Length不足）", 1);
                code = "non";
            }
            else if (datas[2] == 0x0e)
            {
                // When byte 2 is 0x0e, the code comes from bytes 5 and 6, so at least 7 bytes are
                // needed.
                if (datas.Length < 7)
                {
                    P7Log.Print(P7LogTypes.Abnormal, "A7コマンドのコマンドコードが存在しない（Length不足）", 1);
                    // This writes a record holding only port and bound. The full record is still
                    // written at the end, so this case produces two Compulsion entries.
                    P7Log.Print(P7LogTypes.Compulsion, items, detailMode);
                    code = "non";
                }
                else
                {
                    char[] cs = datas[5].ToString("X2").ToCharArray();
                    char[] cs2 = datas[6].ToString("X2").ToCharArray();
                    // Byte 5 is written in hex, then byte 6: 0x12 and 0xAB give "12AB".
                    code = cs[0].ToString() + cs[1].ToString() + cs2[0].ToString() + cs2[1].ToString();
                }
            }
            else
            {
                char[] cs = datas[2].ToString("X2").ToCharArray();
                // The two hex digits are swapped: 0x04 gives "04" and then "40", which matches the
                // "コード: 40" form in the summary.
                code = cs[1].ToString() + cs[0].ToString();
            }
            items.Add("code", code);

            // データの取得
            var datalist = datas.Skip(index).Take(length).Select(d => d.ToString("X2")).ToList();
            // Take limits the slice to what remains after index. With {0x01, 0x2C}, index 1 and
            // length 5, the data field is just "2C".
            var stringBuilder = new StringBuilder();
            foreach (var data in datalist)
            {
                stringBuilder.Append(data);
                stringBuilder.Append(" ");
            }
            // TrimEnd removes the space added after the last byte, giving for example "40 2C".
            var dataString = stringBuilder.ToString().TrimEnd();
            items.Add("data", dataString);

            // ログを通信ログファイルに出力
            P7Log.Print(P7LogTypes.Compulsion, items, detailMode);
        }
    }
}
