/*
 * Groups the driver's enum types: analog adjustment targets, auto-tuning measurement modes, step
 * command modes, command result codes, security extended error codes and status selectors for the
 * 9F command. ComA7Tuning sends AutoTuningMeasurementMode as a single byte holding its ordinal.
 */
using System;

namespace SampleProject.Drivers.WELVAREX7
{
    public class Enums
    {
        public enum AnalogAdjustmentType
        {
            SPR,
            CCWTL,
            CWTL,
        }
        public enum AutoTuningMeasurementMode
        {
            STOP,
            START_BY_POSITION,
            START_BY_TIME,
            START_BY_SPEED,
        }
        public enum ComStepMode
        {
            SERVO_OFF,
            SERVO_ON,
            ORIGIN_SEARCH,
            /// <summary>
            /// ROTATE_MINUS is fixed at 3, directly after ORIGIN_SEARCH (2). Values 4 and 6 have no
            /// name here.
            /// </summary>
            ROTATE_MINUS = 3,
            ROTATE_PLUS = 5,
            Z_PHASE = 7,
            EMERGENCY_STOP = 8,
            GET_ERROR_CODE = 9,
            // ステップ・ジョグ・1ショットは回転方向の指令で送り、量と速度は ComStep の値で決まる
            PLUS_SIDE_STEP = ROTATE_PLUS,
            /// <summary>
            /// These aliases share their value with ROTATE_PLUS or ROTATE_MINUS. ToString on such a
            /// value can therefore yield any of the names that share it.
            /// </summary>
            PLUS_1_SHOT = ROTATE_PLUS,
            JOG_PLUS = ROTATE_PLUS,
            MINUS_SIDE_STEP = ROTATE_MINUS,
            MINUS_1_SHOT = ROTATE_MINUS,
            JOG_MINUS = ROTATE_MINUS,
        }
        public enum CommandResultTypes
        {
            OkResponse,                 // 正常応答
            /// <summary>
            /// OK adds no new value, so ErrorResponse follows it as 1. The later codes run
            /// consecutively up to Another at 10.
            /// </summary>
            OK = OkResponse,            // 正常応答（別名）
            ErrorResponse,              // エラー応答
            Timeout,                    // タイムアウト
            Exception,                  // 例外発生
            DataLengthError,            // データ長のエラー
            DataAddressError,           // ダタアドレスエラー
            DataValueError,             // データ値のエラー
            FunctionCodeError,          // 機能コードのエラー
            CommandNotPossible,         // コマンド受信不可
            CRCError,                   // CRCのエラー
            Another,                    // 上記以外の応答

        }
        public enum SecurityExtendedErrorCode : int
        {
            OK = 0,                         // OK
            InvalidParameter = 1,           // 不正なパラメーター値が設定されました。
            InvalidCall = 2,                // ドライバの呼び出しプログラムで予期しないエラーが返却されました。
            InvalidAuthStatus = 3,          // 認証状態は拒否です。
            InvalidCounter = 4,             // 上位装置サーバに列挙したHash通信回数が違います。
            RecieveReSendDataError = 5,     // ドライバの内部で予期しないエラーが発生（seqno取得のデータの受信エラー・MACデータ再送エラー）
            DataValidationFailed = 6,       // （MACの認証エラーが発生…内容不一致）
            KeyValidationFailed = 7,        // MACの認証エラーが発生（ChallengeKey/MACKeyの証拠生成不一致）
            HWAccelerationError = 8,        // HWアクセラレータにて異常発生（処理の完了が検知できないタイムアウト）
            FlashAccessFaild = 9,           // Flash読込み異常（読み込みエラー）
        }
        public enum System9FCommandStatus
        {
            /// <summary>
            /// The values run from 0 to 4 in declaration order.
            /// </summary>
            ErrorIncidentalInformation_User = 0,    /// エラー付帯情報(ユーザ調整用)
            ErrorIncidentalInformation_Manufacturer, /// エラー付帯情報(製造者調整用)
            LifeInformation,        /// 寿命情報
            RTEXCommunicationError, /// RTEX異常情報
            SafetyUnitInformation,  /// セーフティユニット情報
        }
    }
}
