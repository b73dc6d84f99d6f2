/*
 * Reads the amplifier's nickname. The request is a ParameterSize-long buffer that starts with
 * 0xFF, and the reply carries eight ASCII bytes after one leading byte. An empty name is replaced
 * by the NoNameSet resource text. Mock mode applies the same fallback, with DummyResponse setting
 * NickName from the mock device instead of producing reply bytes.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using CyleVik;
    using SampleProject.Model.Managers;
    using SampleProject.Properties;
    using SampleProject.Types.Enums;
    using SampleProject.Utility;
    using SampleProject.Drivers.WELVAREX7.A7Command;

    /// <summary>
    /// タイトル／ドライバ名／アンプ名を読み出すコマンド (0x00 0x01) を生成する。
    /// </summary>
    public class ComGetA7AmpNickName : A7CommandBase
    {
        /// <summary>
        /// A7Tタイトルを読み出すコマンドを初期化する。
        /// </summary>
        public ComGetA7AmpNickName()
            : base(0x00, 0x01, 0x07)
        {
        }

        /// <summary>
        /// A7Tタイトルを取得する。
        /// </summary>
        public string NickName
        {
            get;
            private set;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータを取得する。
        /// </summary>
        /// <returns>データ書き込みセクションのバイトデータ</returns>
        public override byte[] GetDataSection()
        {
            byte[] data = new byte[this.ParameterSize];

            // Only the first byte is set; the remaining ParameterSize - 1 bytes stay zero.
            data[0] = 0xFF;

            return data;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータから値を取得する。
        /// </summary>
        /// <param name="data">データ書き込みセクションのバイトデータ</param>
        /// <returns>書き込み処理の成否</returns>
        public override bool SetDataSection(byte[] data)
        {
            var bytes = new byte[8];
            // Reply byte 0 is skipped and bytes 1 to 8 form the name, so the reply needs at least
            // nine bytes.
            System.Array.Copy(data, 1, bytes, 0, bytes.Length);
            var name = StringUtility.GetASCIIString(bytes, 0, 8);
            // Only an exactly empty result gets the fallback text; any other string from
            // GetASCIIString is used as the name.
            if (name == string.Empty)
            {
                this.NickName = Resources.NoNameSet;
            }
            else
            {
                this.NickName = name;
            }

            return true;
        }

        /// <summary>
        /// モックモードで通信するとき、DLL 処理でなくここでソフトからの応答を作成する。
        /// </summary>
        /// <param name="productNo">計算モデルのシリアルを取得するためのプロダクトナンバー</param>
        /// <param name="serialNo">計算モデルのシリアルを取得するためのシリアルナンバー</param>
        /// <returns>読み込んだ応答データ</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            Device device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device != null)
            {
                if (device.NickName == string.Empty)
                {
                    this.NickName = Resources.NoNameSet;
                }
                else
                {
                    this.NickName = device.NickName;
                }
            }
            else
            {
                this.NickName = Resources.NoNameSet;
            }

            // The result is stored straight into NickName, so no reply bytes are returned. A
            // missing mock device and an empty device nickname both give the NoNameSet text.
            return null;
        }

        /// <summary>
        /// 単体テストを実施するときに、結果を得るために実行する。
        /// </summary>
        /// <param name="responseCase">単体テストの応答パターン</param>
        /// <param name="productNo">プロダクト番号</param>
        /// <param name="serialNo">通信機器に表示されるシリアル番号(クエリパラメータ値)</param>
        /// <returns>成否</returns>
        public override bool UnitTestResponse(UnitTestCommandResponseCase responseCase, string productNo, string serialNo)
        {
            // Every response case gives the same fixed name and success.
            this.NickName = "Dummy";
            return true;
        }
    }
}
