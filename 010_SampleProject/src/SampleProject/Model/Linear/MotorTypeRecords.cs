using SampleProject.Model.Logs;
using SampleProject.Model.Managers;

namespace SampleProject.Model.Linear
{
    /// <summary>
    /// Alarms情報格納クラス
    /// </summary>
    public class MotorTypeAlarms
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="alarmId">アラームID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="detail">詳細</param>
        public MotorTypeAlarms(int id, int alarmId, int motorType, string name, string detail)
        {
            Id = id;
            AlarmId = alarmId;
            MotorType = motorType;
            // Line breaks are removed from Name so it shows on a single line. "\r\n" is first
            // reduced to "\n" so no stray "\r" is left. Name must not be null, but Detail may keep
            // its line breaks.
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
            Detail = detail;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// アラームID
        /// </summary>
        public int AlarmId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 詳細
        /// </summary>
        public string Detail { get; private set; }
    }

    /// <summary>
    /// ErrorAdditionalInfomation情報格納クラス
    /// </summary>
    public class MotorTypeErrorAdditionalInfomation
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="errorAdditionalInfomationId">エラー付加情報ID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="unit">単位</param>
        public MotorTypeErrorAdditionalInfomation(int id, int errorAdditionalInfomationId, int motorType, string name, string unit)
        {
            Id = id;
            ErrorAdditionalInfomationId = errorAdditionalInfomationId;
            MotorType = motorType;
            // Name and Unit must both be non-null, or Replace throws.
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
            Unit = unit.Replace("\r\n", "\n").Replace("\n", string.Empty);
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// エラー付加情報ID
        /// </summary>
        public int ErrorAdditionalInfomationId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit { get; private set; }
    }

    /// <summary>
    /// Monitor情報格納クラス
    /// </summary>
    public class MotorTypeMonitor
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="monitorId">モニターID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="unit">単位</param>
        public MotorTypeMonitor(int id, int monitorId, int motorType, string name, string unit)
        {
            Id = id;
            MonitorId = monitorId;
            MotorType = motorType;
            // Name and Unit become single-line and must not be null.
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
            Unit = unit.Replace("\r\n", "\n").Replace("\n", string.Empty);
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// モニターID
        /// </summary>
        public int MonitorId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit { get; private set; }
    }

    /// <summary>
    /// NotRotationFactor情報格納クラス
    /// </summary>
    public class MotorTypeNotRotationFactor
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="factorId">非回転要因ID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="detail">詳細</param>
        public MotorTypeNotRotationFactor(int id, int factorId, int motorType, string name, string detail)
        {
            Id = id;
            FactorId = factorId;
            MotorType = motorType;
            // Name and Detail are kept exactly as given; they are not flattened and may be null.
            Name = name;
            Detail = detail;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// 非回転要因ID
        /// </summary>
        public int FactorId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 詳細
        /// </summary>
        public string Detail { get; private set; }
    }

    /// <summary>
    /// パラメータ動作仕様情報格納クラス
    /// </summary>
    public class MotorTypeParameter
    {
        /// <summary>
        /// Name, items and unit must be non-null. Only message gets a null check.
        /// </summary>
        public MotorTypeParameter(int id, int motorType, string name, string message, string items, string unit, double increaseValue)
        {
            Id = id;
            MotorType = motorType;
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
            if (message == null)
            {
                ParameterMessage = string.Empty;
            }
            else
            {
                // All line endings become "\n", so the message keeps its breaks in one consistent
                // form.
                ParameterMessage = message.Replace("\r\n", "\n").Replace("\r", "\n");
            }
            // Items are split into one entry per line, keeping empty entries. For example
            // "A\r\nB\n" gives ["A","B",""], and an empty string gives [""].
            SelectItems = items.Replace("\r\n", "\n").Split('\n', '\r');
            Unit = unit.Replace("\r\n", "\n").Replace("\n", string.Empty);
            IncreaseValue = increaseValue;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// 分類 ID/1,000,000
        /// </summary>
        public int Assortment { get { return GetAssortment(Id); } }

        /// <summary>
        /// 分類No ID/1,000 % 1,000
        /// </summary>
        public int No { get { return GetNo(Id); } }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// パラメータ名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// パラメータメッセージ
        /// </summary>
        public string ParameterMessage { get; private set; }

        /// <summary>
        /// 設定項目
        /// </summary>
        public string[] SelectItems { get; set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit { get; private set; }

        /// <summary>
        /// 増加設定値
        /// </summary>
        public double IncreaseValue { get; private set; }

        /// <summary>
        /// 分類の計算
        /// </summary>
        /// <param name="id">指定するID</param>
        /// <returns>計算した値</returns>
        public static int GetAssortment(int id)
        {
            // Integer division keeps the millions part, for example 12345678 gives 12. A negative
            // ID truncates toward zero.
            return id / 1000000;
        }

        /// <summary>
        /// 通し番号の計算
        /// </summary>
        /// <param name="id">指定するID</param>
        /// <returns>計算した値</returns>
        public static int GetNo(int id)
        {
            // This gives digits 4 to 6 counted from the right, for example 12345678 gives 12345 %
            // 1000 = 345.
            return (id / 1000) % 1000;
        }
    }

    /// <summary>
    /// PinAssignMode情報格納クラス
    /// </summary>
    public class MotorTypePinAssignMode
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="pinAssignModeId">ピンアサインモードID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        public MotorTypePinAssignMode(int id, int pinAssignModeId, int motorType, string name)
        {
            Id = id;
            PinAssignModeId = pinAssignModeId;
            MotorType = motorType;
            // Name becomes a single line and must not be null.
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// ピンアサインモードID
        /// </summary>
        public int PinAssignModeId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }
    }

    /// <summary>
    /// RtexCodes情報格納クラス
    /// </summary>
    public class MotorTypeRtexCodes
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="rtexCodesId">エラーコードID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="unit">単位</param>
        public MotorTypeRtexCodes(int id, int rtexCodesId, int motorType, string name, string unit)
        {
            Id = id;
            RtexCodesId = rtexCodesId;
            MotorType = motorType;
            // Name and Unit are stored as given, without line-break handling, and may be null.
            Name = name;
            Unit = unit;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// エラーコードID
        /// </summary>
        public int RtexCodesId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit { get; private set; }
    }

    /// <summary>
    /// Signals情報格納クラス
    /// </summary>
    public class MotorTypeSignals
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="signalCode">信号コード</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="signalName">名</param>
        public MotorTypeSignals(int id, string signalCode, int motorType, string signalName)
        {
            Id = id;
            SignalCode = signalCode;
            MotorType = motorType;
            // SignalName becomes a single line and must not be null; SignalCode is stored
            // unchanged.
            SignalName = signalName.Replace("\r\n", "\n").Replace("\n", string.Empty);
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// 信号コード
        /// </summary>
        public string SignalCode { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string SignalName { get; private set; }
    }

    /// <summary>
    /// Solutions情報格納クラス
    /// </summary>
    public class MotorTypeSolutions
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="soulutionsId">解決方法ID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="soulutionDetail">詳細の解決方法</param>
        public MotorTypeSolutions(int id, int soulutionsId, int motorType, string soulutionDetail)
        {
            Id = id;
            SoulutionId = soulutionsId;
            MotorType = motorType;
            // The detail text keeps its line breaks and may be null.
            SoulutionDetail = soulutionDetail;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// 解決方法ID
        /// </summary>
        public int SoulutionId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 詳細の解決方法
        /// </summary>
        public string SoulutionDetail { get; private set; }
    }

    /// <summary>
    /// Warnings情報格納クラス
    /// </summary>
    public class MotorTypeWarnings
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="warningNo">警告番号</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="detail">詳細</param>
        public MotorTypeWarnings(int id, string warningNo, int motorType, string name, string detail)
        {
            Id = id;
            WarningNo = warningNo;
            MotorType = motorType;
            // Name becomes a single line and must not be null; Detail keeps its line breaks.
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
            Detail = detail;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// 警告番号
        /// </summary>
        public string WarningNo { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 詳細
        /// </summary>
        public string Detail { get; private set; }
    }

    /// <summary>
    /// WaveGraphItems情報格納クラス
    /// </summary>
    public class MotorTypeWaveGraphItems
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">ID</param>
        /// <param name="waveGraphItemsId">波形グラフ項目ID</param>
        /// <param name="motorType">モータタイプ</param>
        /// <param name="name">名</param>
        /// <param name="detail">詳細</param>
        /// <param name="unit">単位</param>
        public MotorTypeWaveGraphItems(int id, int waveGraphItemsId, int motorType, string name, string detail, string unit)
        {
            Id = id;
            WaveGraphItemsId = waveGraphItemsId;
            MotorType = motorType;
            // Name and Unit become single-line and must not be null; Detail keeps its line breaks.
            Name = name.Replace("\r\n", "\n").Replace("\n", string.Empty);
            Detail = detail;
            Unit = unit.Replace("\r\n", "\n").Replace("\n", string.Empty);
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// 波形グラフ項目ID
        /// </summary>
        public int WaveGraphItemsId { get; private set; }

        /// <summary>
        /// モータタイプ
        /// </summary>
        public int MotorType { get; private set; }

        /// <summary>
        /// 名
        /// </summary>
        public string Name { get; private set; }

        /// <summary>
        /// 詳細
        /// </summary>
        public string Detail { get; private set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit { get; private set; }
    }
}
