/*
 * Runs test-run operations on a drive (servo on and off, positioning moves, homing) by reading and
 * writing objects through the injected IComm, each addressed by an index byte and a subindex byte.
 * Each operation writes control-word bits or parameter values, then polls status objects until an
 * expected bit pattern appears. The polling runs with no delay, or every 10 ms in the servo loops.
 * A failed read or write, comm leaving run mode, or status-word bit 0x08 (the fault flag, per the
 * code's comments) ends an operation with false. The parameter setters accept only a masked status
 * of 0x27 or 0x07, and Move and MoveOrigin refuse to run unless comm reports servo on, so ServoOn
 * has to come before the moves.
 */
using Minas6Tools.Common;
using System;
using System.Threading;
using System.Threading.Tasks;

namespace Minas6Tools.Drivers
{
    /// <summary>
    /// A6通信クラステスト運転モード動作
    /// </summary>
    public class TestRunA5CiA : ITestRun
    {
        // OP INDEX
        const byte OP_INDEX = 0x22;
        /// <summary>
        /// Index bytes are paired with subindex bytes per call: POLARITY, STATUS_FLAGS2 and
        /// TORQUE_ACTUAL_VALUE are used under EXT_OP_INDEX, CURRENT_THRESHOLD under
        /// HOMING_OP_INDEX, and the others under OP_INDEX.
        /// </summary>
        const byte EXT_OP_INDEX = 0x33;
        const byte HOMING_OP_INDEX = 0x2C;

        // OP SUBINDEX
        const byte POSITION_ACTUAL_VALUE = 0x0B;
        /// <summary>
        /// Subindexes mean something only together with an index, and one byte value can appear in
        /// both lists (0x33 is both EXT_OP_INDEX and SQR_MODES_OF_OPERATION), so the argument order
        /// of each call matters.
        /// </summary>
        const byte CONTROL_WORD = 0x02;
        const byte STATUS_WORD = 0x03;
        const byte MODES_OF_OPERATION = 0x09;
        const byte MODES_OF_OPERATION_DISPLAY = 0x0A;
        const byte VELOCITY_WINDOW = 0x2F;
        const byte SQR_MODES_OF_OPERATION = 0x33;
        const byte SQR_OPERATION_DIRECTION = 0x47;
        const byte SQR_OPERATION_OPTION = 0x4A;
        const byte PROFILE_VELOCITY = 0x2E;
        const byte PROFILE_ACCELERATION = 0x30;
        const byte PROFILE_DECELERATION = 0x31;
        const byte HOMING_METHOD = 0x42;
        const byte CURRENT_THRESHOLD = 0x28;
        const byte REQUEST_RUN = 0x04;
        const byte TARGET_POSITION = 0x23;
        const byte POLARITY = 0x36;
        const byte STATUS_FLAGS2 = 0x51;
        const byte TORQUE_ACTUAL_VALUE = 0x32;
        const byte SCAN_MODE_CU = 0x49;


        /// <summary>
        /// Set once by the constructor and used by every member; this class neither creates nor
        /// disposes it.
        /// </summary>
        private IComm comm;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="comm">通信クラス</param>
        public TestRunA5CiA(IComm comm)
        {
            this.comm = comm;
        }

        #region Property

        /// <summary>
        /// Null when the read fails; otherwise the raw value read from
        /// OP_INDEX/POSITION_ACTUAL_VALUE, with no unit conversion.
        /// </summary>
        public int? Position
        {
            get
            {
                int ret;
                if (!comm.GetObject(OP_INDEX, POSITION_ACTUAL_VALUE, out ret))
                {
                    return null;
                }
                return ret;
            }
        }
        public bool GetPosition(out int value)
        {
            value = 0;
            return false;
        }
        #endregion

        #region Public Method

        /// <summary>
        /// Servo ONにする　※テスト運転画面を表示
        /// </summary>
        /// <returns></returns>
        public bool ServoOn()
        {
            int status;
            uint tmpData;

            comm.GetObject(OP_INDEX, CONTROL_WORD, out status);

            // 制御ワード
            tmpData = (uint)(status & 0xFFFFFFF0);
            // Keeps bits 4 to 31 of the current control word and forces the low four bits to 1, so
            // 0x00000046 becomes 0x0000004F.
            tmpData |= 0x0000000F;
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)tmpData))
            {
                return false;
            }
            
            if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
            {
                return false;
            }
            // Waits for the status word masked with 0x6F to read 0x27; for example, 0x0237 & 0x6F
            // = 0x27 ends the wait.
            while ((status & 0x0000006F) != 0x00000027)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モードでない場合はNG
                    return false;
                }
                // 故障状態ならNG
                if ((status & 0x00000008) == 0x00000008)
                {
                    return false;
                }
                // Polls every 10 ms until the target status, the fault bit, loss of run mode or a
                // failed read ends the loop.
                Thread.Sleep(10);
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// サーボOFFする　※テスト運転中を表示
        /// </summary>
        /// <returns></returns>
        public bool ServoOff()
        {
            // サーボオン（テスト運転画面）中であることを一旦解除する
            int status;
            if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
            {
                return false;
            }
            // Picks the control-word write from the current status. Masked 0x07 clears the whole
            // word, waits one second, then sets the low nibble to 6. 0x40, 0x27 or 0x23 set the
            // low nibble to 6 directly. 0x21 under mask 0x4F sets it to 7. Any other status writes
            // nothing and goes straight to the wait below.
            if ((status & 0x0000006F) == 0x00000007)
            {
                // 運転可能時のみ実行する
                if (!comm.SetObject(OP_INDEX, CONTROL_WORD, 0x00000000))
                {
                    return false;
                }
                Thread.Sleep(1000);    // 1秒ほど待つ
                comm.GetObject(OP_INDEX, CONTROL_WORD, out status);

                uint tmpData;
                // Replaces the low nibble with 6 and keeps the upper bits, so 0x0000004F becomes
                // 0x00000046.
                tmpData = (uint)(status & 0xFFFFFFF0);
                tmpData |= 0x00000006;
                if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)tmpData))
                {
                    return false;
                }
            }
            else if ((status & 0x0000004F) == 0x00000040 ||
                     (status & 0x0000006F) == 0x00000027 ||
                     (status & 0x0000006F) == 0x00000023)
            {
                // 無通電状態     or運転可能時
                // 運転可能時１
                comm.GetObject(OP_INDEX, CONTROL_WORD, out status);

                uint tmpData;
                tmpData = (uint)(status & 0xFFFFFFF0);
                tmpData |= 0x00000006;
                if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)tmpData))
                {
                    return false;
                }
            }
            else if ((status & 0x0000004F) == 0x00000021)   
            {
                // サーボオン中（テスト運転画面）
                // サーボオフする
                comm.GetObject(OP_INDEX, CONTROL_WORD, out status);

                uint tmpData;
                tmpData = (uint)(status & 0xFFFFFFF0);
                // Same read-modify-write but with a low nibble of 7, so 0x0000004F becomes
                // 0x00000047.
                tmpData |= 0x00000007;
                if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)tmpData))
                {
                    return false;
                }
            }



            if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
            {
                return false;
            }
            // Whichever branch ran, success means the status word masked with 0x6F reaching 0x21;
            // a status that matched no branch is still waited on here.
            while ((status & 0x0000006F) != 0x00000021)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モードでない場合はNG
                    return false;
                }
                // 故障状態ならNG
                if ((status & 0x00000008) == 0x00000008)
                {
                    return false;
                }
                Thread.Sleep(10);
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// 移動パラメータを設定する
        /// </summary>
        /// <param name="speed">速度[0.01r/min]</param>
        /// <param name="acceleration">加速度[0.01r/min/s]</param>
        /// <param name="deceleration">減速度[0.01r/min/s]</param>
        /// <param name="positioningOption">（ハードウェアには無し）</param>
        /// <returns>true成功</returns>
        public bool SetMoveParams(uint speed, uint acceleration, uint deceleration, PositioningOption positioningOption)
        {
            // Checked before any read, so nothing is written outside run mode.
            if (!comm.IsRunMode)
            {
                // テスト運転モードでない場合はNG
                return false;
            }

            long convValue;
            uint work;
            int setData;
            int status;
            if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
            {
                return false;
            }
            // Only the 0x6F-masked pattern is compared from here on. 0x27 goes straight to mode
            // selection, 0x07 first gets the control-word writes, and any other state returns
            // false with nothing written.
            status &= 0x0000006F;
            if (status != 0x00000027)
            {
                // 状態が運転可能でない場合
                if (status == 0x00000007)
                {
                    // 制御ワードのOP.ENを有効にするためにSon OFFにして、エンコーダの状態を変更する
                    if (!comm.SetObject(OP_INDEX, CONTROL_WORD, 0x0000000F))
                    {
                        return false;
                    }
                    if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
                    {
                        return false;
                    }
                    // Read back after the 0x0F write, so bit 0x20 is added on top of what the
                    // drive now reports; 0x0000000F becomes 0x0000002F.
                    setData |= 0x00000020;
                    if (!comm.SetObject(OP_INDEX, CONTROL_WORD, setData))
                    {
                        return false;
                    }
                }
                else
                {
                    // それ以外はNG
                    return false;
                }
            }

            // 駆動モード選択
            if (!comm.SetObject(OP_INDEX, MODES_OF_OPERATION, 0x00000001))
            {
                return false;
            }
            // 駆動モード選択反映待ち
            work = 0x00000000;
            // Loops with no delay until MODES_OF_OPERATION_DISPLAY reads back 1, so the profile
            // values below are written only after the mode change shows on the drive; the status
            // word is checked for the fault bit on every pass.
            while (work != 0x01)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モードで無い場合
                    return false;
                }
                if (!comm.GetObject(OP_INDEX, MODES_OF_OPERATION_DISPLAY, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態ならNG
                    return false;
                }
            }

            // 重複指令有効化
            if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
            {
                return false;
            }
            // ORs in bit 0x40 without clearing anything, so bits set earlier, such as 0x20 on the
            // 0x07 path, stay set.
            setData |= 0x00000040;
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, setData))
            {
                return false;
            }
            // 速度
            convValue = speed;
            // Reinterprets values above int.MaxValue as two's complement so Convert.ToInt32 does
            // not throw OverflowException: 0xFFFFFFFF (4294967295) minus 0x100000000 gives -1,
            // which has the same 32-bit pattern as the input.
            if (convValue > 0x7FFFFFFF)
            {
                convValue -= 0x100000000;
            }
            setData = Convert.ToInt32(convValue);
            if (!comm.SetObject(OP_INDEX, PROFILE_VELOCITY, setData))
            {
                return false;
            }
            // 加速度
            convValue = acceleration;
            if (convValue > 0x7FFFFFFF)
            {
                convValue -= 0x100000000;
            }
            setData = Convert.ToInt32(convValue);
            if (!comm.SetObject(OP_INDEX, PROFILE_ACCELERATION, setData))
            {
                return false;
            }
            // 減速度
            convValue = deceleration;
            if (convValue > 0x7FFFFFFF)
            {
                convValue -= 0x100000000;
            }
            setData = Convert.ToInt32(convValue);
            if (!comm.SetObject(OP_INDEX, PROFILE_DECELERATION, setData))
            {
                return false;
            }
            // モータ動作速度切り替え閾値
            setData = 0x00000000;
            // These fixed values are written on every call whatever the arguments: VELOCITY_WINDOW
            // 0, SQR_MODES_OF_OPERATION 0, SQR_OPERATION_DIRECTION 1, SCAN_MODE_CU 0 and
            // SQR_OPERATION_OPTION 0.
            if (!comm.SetObject(OP_INDEX, VELOCITY_WINDOW, setData))
            {
                return false;
            }
            // 状態モード選択　位置制御モード
            setData = 0x00000000;
            if (!comm.SetObject(OP_INDEX, SQR_MODES_OF_OPERATION, setData))
            {
                return false;
            }
            // 動作方向選択
            setData = 0x00000001;
            if (!comm.SetObject(OP_INDEX, SQR_OPERATION_DIRECTION, setData))
            {
                return false;
            }
            // 急停止
            setData = 0x00000000;
            if (!comm.SetObject(OP_INDEX, SCAN_MODE_CU, setData))
            {
                return false;
            }
            setData = 0x00000000;
            if (!comm.SetObject(OP_INDEX, SQR_OPERATION_OPTION, setData))
            {
                return false;
            }
            // 運転要求
            setData = 0x00000005;
            // REQUEST_RUN gets 5 last, so it is sent only after every earlier write succeeded; a
            // failure before it returns false and leaves the earlier writes in place on the drive.
            if (!comm.SetObject(OP_INDEX, REQUEST_RUN, setData))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 移動する
        /// </summary>
        /// <param name="delta">相対値指定の移動ピッチ[パルス]</param>
        /// <returns>true成功</returns>
        public bool Move(int delta)
        {
            if (!comm.IsRunMode)
            {
                // テスト運転モードでない場合はNG
                return false;
            }

            // Nothing is written when either the run-mode or the servo-on check fails.
            if (!comm.IsServoOn)
            {
                // Servo Off中の場合はNG
                return false;
            }

            uint work;
            int setData;
            // delta goes straight to TARGET_POSITION with no range check or conversion.
            if (!comm.SetObject(OP_INDEX, TARGET_POSITION, delta))
            {
                return false;
            }

            int polarity;
            if (!comm.GetObject(EXT_OP_INDEX, POLARITY, out polarity))
            {
                return false;
            }
            int statusFlags2;
            if (!comm.GetObject(EXT_OP_INDEX, STATUS_FLAGS2, out statusFlags2))
            {
                return false;
            }

            // Stopオフセット反転中は反映待ち
            if ((polarity & 0x00000010) != 0 & (statusFlags2 & 0x00000010) != 0)
            {
                // Clears POLARITY bit 0, and only runs when bit 0x10 is set in both POLARITY and
                // STATUS_FLAGS2. int & uint is computed as long, and the 0xFFFFFFFE mask keeps it
                // within uint range, so Convert.ToUInt32 cannot throw: polarity -1 gives
                // 0xFFFFFFFE, which is written back as -2.
                work = Convert.ToUInt32(polarity & 0xFFFFFFFE);
                if (!comm.SetObject(EXT_OP_INDEX, POLARITY, (int)work))
                {
                    return false;
                }

                while ((work & 0x00000001) != 0x00000000)
                {
                    if (!comm.IsRunMode)
                    {
                        // テスト運転モード中でない場合はNG
                        return false;
                    }
                    if (!comm.GetObject(EXT_OP_INDEX, STATUS_FLAGS2, out setData))
                    {
                        return false;
                    }
                    work = (uint)setData;
                    if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                    {
                        return false;
                    }
                    if ((setData & 0x00000008) == 0x00000008)
                    {
                        // 故障状態のときはNG
                        return false;
                    }
                }
            }
            if (!comm.GetObject(EXT_OP_INDEX, POLARITY, out setData))
            {
                return false;
            }
            // Sets POLARITY bit 0; the loop below then waits, with no delay, for STATUS_FLAGS2 bit
            // 0 before Start is issued.
            setData |= 0x00000001;
            if (!comm.SetObject(EXT_OP_INDEX, POLARITY, setData))
            {
                return false;
            }
            // work starts at 0, so STATUS_FLAGS2 is read at least once.
            work = 0x00000000;
            while ((work & 0x00000001) == 0x00000000)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モード中でない場合はNG
                    return false;
                }
                if (!comm.GetObject(EXT_OP_INDEX, STATUS_FLAGS2, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }
            // Start
            if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
            {
                return false;
            }
            // Start sets control-word bit 0x10 and keeps the rest; the next loop waits for bit
            // 0x10 of the value read from EXT_OP_INDEX/TORQUE_ACTUAL_VALUE to go high.
            setData |= 0x00000010;
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, setData))
            {
                return false;
            }
            // 移動中が解除（移動中の場合はFalse）
            work = 0x00000000;
            while ((work & 0x00000010) == 0x00000000)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モード中でない場合はNG
                    return false;
                }
                if (!comm.GetObject(EXT_OP_INDEX, TORQUE_ACTUAL_VALUE, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }
            // Start
            if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
            {
                return false;
            }
            // Clears control-word bit 0x10 (0x0000005F becomes 0x0000004F), then waits for the
            // same read-back bit to drop. Move therefore returns once both edges of Start were
            // seen, not when the move finishes; MoveDone checks that.
            work = Convert.ToUInt32(setData & 0xFFFFFFEF);
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)work))
            {
                return false;
            }
            // Starting work at 0x10 forces at least one read before the loop can end.
            work = 0x00000010;
            while ((work & 0x00000010) != 0x00000000)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モード中でない場合はNG
                    return false;
                }
                if (!comm.GetObject(EXT_OP_INDEX, TORQUE_ACTUAL_VALUE, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// 移動完了しているか
        /// </summary>
        /// <returns>true移動完了 false移動中</returns>
        public bool MoveDone()
        {
            if (!comm.IsRunMode)
            {
                // テスト運転モード中でない場合はNG
                return false;
            }

            int status;
            int setData;
            if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
            {
                return false;
            }
            // Status-word bit 0x400 clear means not done. false also comes from read failures and
            // from not being in run mode, so callers cannot tell these apart from a move still
            // running.
            if ((status & 0x00000400) != 0x00000400)
            {
                // 移動中（移動完了　目標位置へ動作していない）
                return false;
            }
            if (!comm.GetObject(EXT_OP_INDEX, POLARITY, out setData))
            {
                return false;
            }
            // On completion, clears POLARITY bit 0x10 (0x00000011 becomes 0x00000001), so every
            // call that reports done also writes to the drive.
            uint work = Convert.ToUInt32(setData & 0xFFFFFFEF);
            if (!comm.SetObject(EXT_OP_INDEX, POLARITY, (int)work))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 移動を中止する
        /// </summary>
        /// <returns>true成功</returns>
        public bool MoveStop()
        {
            if (!comm.IsRunMode)
            {
                // テスト運転モードでない場合はNG
                return false;
            }

            // 移動中以外は早々に終了
            if (MoveDone())
            {
                // Returns false when MoveDone reports done, and that call has already cleared
                // POLARITY bit 0x10; a false from MoveDone, whether moving or a read failure, goes
                // on to the stop write.
                return false;
            }

            uint setData;
            int status;
            if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out status))
            {
                return false;
            }
            // Replaces the low nibble with 0x0B and keeps the upper bits, so 0x0000005F becomes
            // 0x0000005B; after the mask the long result fits in uint.
            setData = Convert.ToUInt32((status & 0xFFFFFFF0) | 0x0000000B);
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)setData))
            {
                return false;
            }
            // 駆動完了⇒Operation enable状態遷移を確認する
            setData = 0x00000000;
            while ((setData & 0x0000006F) == 0x00000007)
            {
                // テストランモードでなくなった場合は終了する（用途上ありえないはず）
                if (!comm.IsRunMode)
                {
                    return false;
                }
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
                {
                    return false;
                }
                setData = (uint)status;
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 原点復帰移動パラメータを設定する
        /// </summary>
        /// <param name="originMethod">原点復帰動作方式選択</param>
        /// <param name="torqueLimit">原点復帰推力制限</param>
        /// <param name="recogTime">原点推力検出時間</param>
        /// <param name="discard">（ハードウェアなし）</param>
        /// <param name="homeOffset">ホームオフセット[パルス]</param>
        /// <param name="highSpeed">原点復帰中速度[0.01r/min]</param>
        /// <param name="lowSpeed">原点復帰低速度[0.01r/min]</param>
        /// <param name="acceleration">原点復帰加速度[0.01r/min/s]</param>
        /// <returns>true成功</returns>
        public bool SetMoveOriginParams(sbyte originMethod, ushort torqueLimit, ushort recogTime, uint discard,
                                        int homeOffset, uint highSpeed, uint lowSpeed, uint acceleration)
        {
            if (!comm.IsRunMode)
            {
                // テスト運転モードでない場合はNG
                return false;
            }

            long convValue;
            uint work;
            int setData;
            int status;
            if (!comm.GetObject(OP_INDEX, STATUS_WORD, out status))
            {
                return false;
            }
            status &= 0x0000006F;
            // Same status precheck as SetMoveParams: masked 0x27 proceeds, 0x07 gets 0x0F and then
            // bit 0x20 added, and anything else returns false before any write.
            if (status != 0x00000027)
            {
                // 状態が運転可能でない場合
                if (status == 0x00000007)
                {
                    // 制御ワードのOP.ENを有効にするためにSon OFFにして、エンコーダの状態を変更する
                    if (!comm.SetObject(OP_INDEX, CONTROL_WORD, 0x0000000F))
                    {
                        return false;
                    }
                    if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
                    {
                        return false;
                    }
                    setData |= 0x00000020;
                    if (!comm.SetObject(OP_INDEX, CONTROL_WORD, setData))
                    {
                        return false;
                    }
                }
                else
                {
                    // それ以外はNG
                    return false;
                }
            }

            // 駆動モード選択
            if (!comm.SetObject(OP_INDEX, MODES_OF_OPERATION, 0x00000001))
            {
                return false;
            }
            // 駆動モード選択反映待ち
            work = 0x00000000;
            // The mode is first set to 1 and confirmed, then set to 6 and confirmed below; each
            // change is awaited through MODES_OF_OPERATION_DISPLAY before the next write.
            while (work != 0x01)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モードで無い場合
                    return false;
                }
                if (!comm.GetObject(OP_INDEX, MODES_OF_OPERATION_DISPLAY, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態ならNG
                    return false;
                }
            }

            // 駆動モード選択
            if (!comm.SetObject(OP_INDEX, MODES_OF_OPERATION, 0x00000006))
            {
                return false;
            }
            // 駆動モード選択反映待ち
            work = 0x00000000;
            // Leaves mode 6 in effect for the homing values and the REQUEST_RUN write that follow.
            while (work != 0x06)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モードで無い場合
                    return false;
                }
                if (!comm.GetObject(OP_INDEX, MODES_OF_OPERATION_DISPLAY, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態ならNG
                    return false;
                }
            }

            // 原点復帰方式切替
            setData = originMethod;
            // sbyte widens to int with its sign, so an originMethod of -1 is written as -1
            // (0xFFFFFFFF).
            if (!comm.SetObject(OP_INDEX, HOMING_METHOD, setData))
            {
                return false;
            }
            // 原点復帰時推力限制
            setData = torqueLimit;
            // torqueLimit and recogTime widen from ushort, so they are never negative; unlike the
            // other homing values, these two go under HOMING_OP_INDEX.
            if (!comm.SetObject(HOMING_OP_INDEX, CURRENT_THRESHOLD, setData))
            {
                return false;
            }
            // 原点復帰推力検出時間
            setData = recogTime;
            if (!comm.SetObject(HOMING_OP_INDEX, 0x29, setData))
            {
                return false;
            }
            // ホームオフセット (the object that IComm.HomeOffset reads)
            setData = homeOffset;
            if (!comm.SetObject(OP_INDEX, 0x27, setData))
            {
                return false;
            }
            // 原点復帰中速度
            convValue = highSpeed;
            // Same two's complement reinterpretation as in SetMoveParams; 0x80000000 becomes
            // -2147483648.
            if (convValue > 0x7FFFFFFF)
            {
                convValue -= 0x100000000;
            }
            setData = Convert.ToInt32(convValue);
            if (!comm.SetObject(OP_INDEX, 0x44, setData))
            {
                return false;
            }
            // 原点復帰低速度
            convValue = lowSpeed;
            if (convValue > 0x7FFFFFFF)
            {
                convValue -= 0x100000000;
            }
            setData = Convert.ToInt32(convValue);
            if (!comm.SetObject(OP_INDEX, 0x45, setData))
            {
                return false;
            }
            // 原点復帰加速度/減速度
            convValue = acceleration;
            if (convValue > 0x7FFFFFFF)
            {
                convValue -= 0x100000000;
            }
            setData = Convert.ToInt32(convValue);
            if (!comm.SetObject(OP_INDEX, 0x46, setData))
            {
                return false;
            }
            // 状態モード選択　位置制御モード
            setData = 0x00000000;
            // From here to the end, these writes repeat the fixed values and the REQUEST_RUN 5
            // used by SetMoveParams.
            if (!comm.SetObject(OP_INDEX, SQR_MODES_OF_OPERATION, setData))
            {
                return false;
            }
            // 動作方向選択
            setData = 0x00000001;
            if (!comm.SetObject(OP_INDEX, SQR_OPERATION_DIRECTION, setData))
            {
                return false;
            }
            // 急停止
            setData = 0x00000000;
            if (!comm.SetObject(OP_INDEX, SCAN_MODE_CU, setData))
            {
                return false;
            }
            setData = 0x00000000;
            if (!comm.SetObject(OP_INDEX, SQR_OPERATION_OPTION, setData))
            {
                return false;
            }
            // 運転要求
            setData = 0x00000005;
            if (!comm.SetObject(OP_INDEX, REQUEST_RUN, setData))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 原点復帰移動を実行する
        /// </summary>
        /// <returns>true成功</returns>
        public bool MoveOrigin()
        {
            if (!comm.IsRunMode)
            {
                // テスト運転モードでない場合はNG
                return false;
            }

            if (!comm.IsServoOn)
            {
                // Servo Off中の場合はNG
                return false;
            }

            int status;
            int setData;
            // Same POLARITY/STATUS_FLAGS2 and Start-bit handshake as Move, but with no target
            // write; it relies on mode 6 and the homing values SetMoveOriginParams already wrote,
            // and nothing here checks them again.
            if (!comm.GetObject(EXT_OP_INDEX, POLARITY, out setData))
            {
                return false;
            }
            if (!comm.GetObject(EXT_OP_INDEX, STATUS_FLAGS2, out status))
            {
                return false;
            }
            uint work;
            // Stopオフセット反転中は反映待ち
            if ((setData & 0x00000010) != 0 & (status & 0x00000010) != 0)
            {
                work = Convert.ToUInt32(setData & 0xFFFFFFFE);
                if (!comm.SetObject(EXT_OP_INDEX, POLARITY, (int)work))
                {
                    return false;
                }
                while ((work & 0x00000001) != 0x00000000)
                {
                    if (!comm.IsRunMode)
                    {
                        // テスト運転モード中でない場合はNG
                        return false;
                    }
                    if (!comm.GetObject(EXT_OP_INDEX, STATUS_FLAGS2, out setData))
                    {
                        return false;
                    }
                    work = (uint)setData;
                    if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                    {
                        return false;
                    }
                    if ((setData & 0x00000008) == 0x00000008)
                    {
                        // 故障状態のときはNG
                        return false;
                    }
                }
            }
            if (!comm.GetObject(EXT_OP_INDEX, POLARITY, out setData))
            {
                return false;
            }
            setData |= 0x00000001;
            if (!comm.SetObject(EXT_OP_INDEX, POLARITY, setData))
            {
                return false;
            }
            work = 0x00000000;
            while ((work & 0x00000001) == 0x00000000)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モード中でない場合はNG
                    return false;
                }
                if (!comm.GetObject(EXT_OP_INDEX, STATUS_FLAGS2, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }
            // Start(原点復帰動作開始指令ON)
            if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
            {
                return false;
            }
            // Start edge: sets bit 0x10, then the loop waits for read-back bit 0x10 to rise; the
            // part below lowers it and waits for it to fall.
            setData |= 0x00000010;
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, setData))
            {
                return false;
            }
            // 移動中が解除（移動中の場合はFalse）
            work = 0x00000000;
            while ((work & 0x00000010) == 0x00000000)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モード中でない場合はNG
                    return false;
                }
                if (!comm.GetObject(EXT_OP_INDEX, TORQUE_ACTUAL_VALUE, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }
            // Start(原点復帰動作開始指令OFF)
            if (!comm.GetObject(OP_INDEX, CONTROL_WORD, out setData))
            {
                return false;
            }
            work = Convert.ToUInt32(setData & 0xFFFFFFEF);
            if (!comm.SetObject(OP_INDEX, CONTROL_WORD, (int)work))
            {
                return false;
            }
            work = 0x00000010;
            while ((work & 0x00000010) != 0x00000000)
            {
                if (!comm.IsRunMode)
                {
                    // テスト運転モード中でない場合はNG
                    return false;
                }
                if (!comm.GetObject(EXT_OP_INDEX, TORQUE_ACTUAL_VALUE, out setData))
                {
                    return false;
                }
                work = (uint)setData;
                if (!comm.GetObject(OP_INDEX, STATUS_WORD, out setData))
                {
                    return false;
                }
                if ((setData & 0x00000008) == 0x00000008)
                {
                    // 故障状態のときはNG
                    return false;
                }
            }
            // true means both edges of the Start bit were acknowledged, not that homing has
            // finished.
            return true;
        }

        /// <summary>
        /// 現在位置を原点判定の補正値として設定する
        /// </summary>
        /// <param name="homeOffset">原点位置[パルス]</param>
        /// <returns>true成功</returns>
        public bool SetCurrentPositionAsHoming(int homeOffset)
        {
            return false;
        }

        /// <summary>
        /// JOG移動パラメータを設定する
        /// </summary>
        /// <param name="acceleration">JOG加速度[r/min/s]</param>
        /// <param name="deceleration">JOG減速度[r/min/s]</param>
        /// <returns>true成功</returns>
        public bool SetJogMoveParams(uint acceleration, uint deceleration)
        {
            return false;
        }

        /// <summary>
        /// 磁極位置推定実行前処理を行う
        /// </summary>
        /// <returns>true成功</returns>
        public Task<bool> MagneticPolePosEstPreOperation()
        {
            return Task.FromResult<bool>(false);
        }
        #endregion
    }
}
