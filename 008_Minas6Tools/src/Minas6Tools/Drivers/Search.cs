/*
 * Finds drives on USB slots 0 to 255 and rebuilds the Devices list, giving each drive a Product
 * chosen from a list built out of SeriesType.def5 definition files. AddProductsConfig must run
 * before UpdateDevices, because GetProduct only searches the products list that AddProductsConfig
 * fills; until then every found device gets a null Product. ProductSetting turns each definition
 * subdirectory into a Product by matching its folder name against series names read by
 * LoadSeriesType, and asks the optional gantry delegate for the gantry capability. The class is a
 * singleton reached through Instance, and each refresh clears and rebuilds both lists.
 */
using Minas6Tools.Common;
using Minas6Tools.Drivers.Commands;
using Minas6ToolComm.Properties;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ConetCommon.Utilities.Helpers;

namespace Minas6Tools.Drivers
{
    /// <summary>
    /// モーター探索クラス
    /// </summary>
    public class Search
    {
        /// <summary>
        /// 検査クラスのパブリックプロパティ（装置リスト）
        /// </summary>
        public List<Device> Devices { get; private set; } = new List<Device>();

        /// <summary>
        /// 通信クラス
        /// </summary>
        A6Comm comm = new A6Comm();
        /// <summary>
        /// Order matters here: GetProduct returns the first entry whose IsMatch accepts the model,
        /// so the ".*" entry that AddProductsConfig appends only wins when nothing before it
        /// matches.
        /// </summary>
        List<Product> products = new List<Product>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        private Search()
        {
        }

        /// <summary>
        /// 接続装置の製品情報取得delegate
        /// </summary>
        public Func<string, int> PANATERMReadGantryInformation { get; set; }

        /// <summary>
        /// 装置を検索する
        /// </summary>
        public void UpdateDevices()
        {
            // Cleared first, so a rescan replaces earlier results, drives that are gone drop out,
            // and entries end up in slot order.
            Devices.Clear();
            // USBポートを探索する（デバイスは最大で256台まで対応できる）

            for (int usbNo = 0; usbNo < 256; usbNo++)
            {
                // Only Success and AlreadyConnected add an entry; any other result leaves that
                // slot out of Devices.
                ConnectResults connectResult = comm.Connect(usbNo);
                if (connectResult == ConnectResults.Success)
                {
                    Device device = new Device();
                    ComReadAmpNickName comReadAmpNickName = new ComReadAmpNickName();

                    // 製品型式、シリアルNoを読み出し
                    comm.GetMachineInfo(out var modelDesignation, out var serialNo);

                    // NickName取得
                    comm.SendCommand(comReadAmpNickName);

                    // エンコーダ位置取得
                    comm.GetEncoderData(out var encoderID, out var encoderStatus, out var singleTurnData, out var multiTurnData);

                    // ファーム情報取得
                    comm.GetAmpVersion(0, 0, out var cpu1Version);
                    // Judging by the variables they fill, the first argument picks the CPU (0 for
                    // CPU1, 2 for CPU2) and the second picks version (0) or revision (1).
                    comm.GetAmpVersion(0, 1, out var cpu1Revision);
                    comm.GetAmpVersion(2, 0, out var cpu2Version);
                    comm.GetAmpVersion(2, 1, out var cpu2Revision);

                    // 製品情報取得
                    Product product = GetProduct(modelDesignation);

                    device.NickName = comReadAmpNickName.NickName;
                    device.Serial = serialNo;
                    device.UsbNo = usbNo;
                    device.Model = modelDesignation;
                    device.Product = product;
                    device.SingleTurnData = singleTurnData;
                    device.MultiTurnData = multiTurnData;
                    device.CPU1Version = cpu1Version;
                    device.CPU1Revision = cpu1Revision;
                    device.CPU2Version = cpu2Version;
                    device.CPU2Revision = cpu2Revision;

                    Devices.Add(device);
                    // Disconnects before the loop moves on, so the shared comm object is not still
                    // holding this slot when the next Connect runs.
                    comm.DisConnect();

                }
                else if (connectResult == ConnectResults.AlreadyConnected)
                {
                    // 他処理でドライブ接続中
                    Device device = new Device();
                    // A slot held by another process still gets an entry, with placeholder serial
                    // and model text from resources and no other fields set.
                    device.Serial = Resources.ConnectAlreadyDeviceSirial;
                    device.Model = Resources.ConnectAlreadyDeviceModel;

                    Devices.Add(device);
                }
            }
        }

        /// <summary>
        /// 製品情報登録（SeriesType.def5）
        /// </summary>
        public void AddProductsConfig()
        {
            // The series table under the working directory is read once and passed to every
            // ProductSetting call as the first lookup table.
            Dictionary<string, string> existsSeries = LoadSeriesType(Path.Combine(Environment.CurrentDirectory, "ini", "def", "SeriesType.def5"));

            // Cleared before the directory scan, so if GetDirectories throws
            // DirectoryNotFoundException the list is left empty rather than stale.
            products.Clear();
            // 製品情報を先に登録する
            var directories = Directory.GetDirectories(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvolin Industry", "PANATERM", "ini", "def"));
            // A subdirectory becomes a product only when ProductSetting finds its folder name as a
            // series name; other folders are skipped, and the catch-all entry is appended after
            // the loop.
            foreach (string directory in directories)
            {
                Product product;
                if (ProductSetting(directory, existsSeries, out product))
                {
                    products.Add(product);
                }
            }
            // エラー品番用を活用
            products.Add(new Product()
            {
                Name = "--------",
                RegexString = ".*",
                GantrySupport = false,
            });
        }

        /// <summary>
        /// 製品情報取得
        /// </summary>
        /// <param name="model">型式</param>
        /// <returns>製品情報</returns>
        public Product GetProduct(string model)
        {
            // Linear scan in list order. When several patterns fit one model, the directory order
            // returned by GetDirectories decides. Returns null when the list is empty or no entry
            // matches.
            foreach (Product product in products)
            {
                if (product.IsMatch(model))
                {
                    return product;
                }
            }
            return null;
        }

        /// <summary>
        /// 製品情報登録（SeriesType.def5）
        /// </summary>
        /// <param name="directory">SeriesType.def5をおいているディレクトリ</param>
        /// <param name="product">製品情報</param>
        /// <returns>成功：true 失敗false</returns>
        private bool ProductSetting(string directory, Dictionary<string, string> seriesTypes, out Product product)
        {
            // The out value is always a new object, even when false is returned; the caller only
            // keeps it on true.
            product = new Product();

            foreach (var typeList in seriesTypes)
            {
                // Compares the last path segment (for "...\def\SeriesA" that is "SeriesA") with
                // the dictionary value, which is the series name, using an ordinal case-sensitive
                // comparison; the key, a pattern, becomes RegexString.
                if (string.Equals(directory.Substring(directory.LastIndexOf(Path.DirectorySeparatorChar) + 1), typeList.Value))
                {
                    product.Name = typeList.Value;
                    product.RegexString = typeList.Key;
                    break;
                }
            }

            // 製品情報が見つからなかった場合は（SeriesType.def5）参照する
            if (product.Name is null)
            {
                // Fallback used only when the shared table had no entry for this folder: the
                // folder's own SeriesType.def5 is parsed the same way.
                string seriesTypePath = Path.Combine(directory, "SeriesType.def5");
                Dictionary<string, string> seriesTypeList = LoadSeriesType(seriesTypePath);
                foreach (var typeList in seriesTypeList)
                {
                    if (string.Equals(directory.Substring(directory.LastIndexOf(Path.DirectorySeparatorChar) + 1), typeList.Value))
                    {
                        product.Name = typeList.Value;
                        product.RegexString = typeList.Key;
                        break;
                    }
                }
            }

            // A folder without a matching name is not a product, and false tells AddProductsConfig
            // to skip it.
            if (product.Name is null)
            {
                return false;
            }

            // ガントリー制御可能性
            if (PANATERMReadGantryInformation is null)
            {
                product.GantrySupport = false;
                product.GantryValidType = Product.GantryType.Invalid;
            }
            else
            {
                // The delegate receives the series name. -1 means no gantry, and 1 to 3 map to
                // gantry types. Any other value, for example 0, still sets GantrySupport to true
                // but with GantryType.Invalid.
                int gantryCapability = PANATERMReadGantryInformation(product.Name);
                if (gantryCapability == -1)
                {
                    product.GantrySupport = false;
                    product.GantryValidType = Product.GantryType.Invalid;

                }
                else
                {
                    product.GantrySupport = true;
                    switch (gantryCapability)
                    {
                        case 1: // トルク指令有効
                            product.GantryValidType = Product.GantryType.TorqueValid;
                            break;
                        case 2: // 速度/位置指令有効
                            product.GantryValidType = Product.GantryType.PositionValid;
                            break;
                        case 3: // トルク指令、速度/位置指令の両方有効
                            product.GantryValidType = Product.GantryType.TorquePositiobValid;
                            break;
                        default: // 不正値
                            product.GantryValidType = Product.GantryType.Invalid;
                            break;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// SeriesType.def5読込
        /// </summary>
        /// <param name="path">SeriesType.def5が存在しているパス</param>
        /// <returns>Seriesタイプリスト</returns>
        private Dictionary<string, string> LoadSeriesType(string path)
        {
            // After a row whose first field contains "SERIES CODE", the next row is skipped and
            // then rows are read in pairs (name, then pattern) until a first field contains "END".
            // Example: rows SERIES CODE, header, "A", "A.*", END give {"A.*": "A"}.
            Dictionary<string, string> seriesTypes = new Dictionary<string, string>();
            bool seriesTypeRead = false;
            IList<IList<string>> values = FileHelper.ReadSeparatedFile(path, ',');

            for (int line = 0; line < values.Count; line++)
            {
                if (values[line][0].Contains("END"))
                {
                    seriesTypeRead = false;
                }

                if (seriesTypeRead)
                {
                    // 型式
                    string typeName = values[line][0].Trim().Trim('"');
                    // This increment takes the pattern row, so the loop's own increment lands on
                    // the next name row.
                    line++;
                    string regex = values[line][0].Trim().Trim('"');
                    // Keyed by pattern: a repeated pattern makes Dictionary.Add throw
                    // ArgumentException, while one name under several patterns is kept.
                    seriesTypes.Add(regex, typeName);
                }

                if (values[line][0].Contains("SERIES CODE"))
                {
                    // Together with the loop increment, this skips the row right after the marker,
                    // so reading starts two rows below "SERIES CODE".
                    line++;
                    seriesTypeRead = true;
                }
            }
            return seriesTypes;
        }


        /// <summary>
        /// The only instance, since the constructor is private.
        /// </summary>
        public static Search Instance { get; } = new Search();
    }
}
