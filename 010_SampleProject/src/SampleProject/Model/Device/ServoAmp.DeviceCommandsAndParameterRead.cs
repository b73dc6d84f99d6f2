/*
 * Reads data from a servo amplifier by building command objects, sending them through Comm and
 * copying each reply's fields into out parameters or properties of this ServoAmp. Comm is shared
 * by every method here; most methods treat a null Comm or a failed send as failure, though a few
 * report success instead. Wave data and parameter lists are read in fixed-size blocks: waveform
 * blocks are placed one after another in a single buffer, and parameter id lists are split into
 * chunks of ReadParameterMax ids and padded with a filler id. When Comm is a MockCom, some methods
 * take other paths: wave reads handle errors differently, and diagnostic values are changed
 * randomly. The virtual methods that only return false or empty results are there for derived
 * classes to override.
 */
using CyleVik;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Drivers.PANATERM7.A7Command.C7Model;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Common;
using SampleProject.Model.CommunicationSetting;
using SampleProject.Model.Linear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.ViewModel;
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Drivers.WELVAREX7.A6Command;

namespace SampleProject.Model.Device
{
    public partial class ServoAmp : ViewModelBase, IDeviceTreeItem
    {
        #region メソッド
        /// <summary>
        /// 波形分割データ記録取得
        /// </summary>
        /// <param name="channel"></param>
        /// <param name="timeStamp"></param>
        /// <param name="resultData"></param>
        /// <param name="errorCode"></param>
        /// <returns></returns>
        public virtual bool SplitReadingWaveGraphic(byte channel, out ulong timeStamp, out int[] resultData, out byte errorCode)
        {
            // The 1024-entry buffer is allocated before any check, so every early return still
            // gives the caller a zero-filled array rather than null.
            resultData = new int[1024];
            errorCode = 0;
            timeStamp = 0;

            // Without a ProductNo the wave item database cannot be queried, so the method fails
            // before sending anything.
            if (string.IsNullOrEmpty(this.ProductNo))
            {
                return false;
            }

            // サイズの取得
            WaveGraphItem waveGraphItem = PanatermManager.Instance.GetWaveGraphItemDB(this.ProductNo, this.Childs[0].LinearAmpType)?.Where(x => x.Id == this.WaveGraphicParameter.MeasurementParameter.Channels[channel]).FirstOrDefault();
            // The number of blocks to request is the item's Size, or 16 when no item matched. The
            // command is later told whether that count equals 16.
            byte size = waveGraphItem == null ? (byte)16 : (byte)waveGraphItem.Size;

            // Each pass requests block i of the channel and copies it into its own slice of
            // resultData.
            for (byte i = 0; i < size; i++)
            {
                // The third argument is true only when 16 blocks are being read.
                ComWaveGraphicSplitReading command = new ComWaveGraphicSplitReading(i, channel, size == 16);

                // With a MockCom the plain SendCommand path is used, and only a failed send counts
                // as failure.
                if (Comm is MockCom)
                {
                    // A null Comm makes isSent false, and the method returns false below.
                    bool isSent = Comm != null && Comm.SendCommand(command);
                    // The error code is read even when the send fails, so the caller always sees
                    // the command's last value.
                    errorCode = command.ErrorResultCode;

                    if (!isSent)
                    {
                        return false;
                    }

                    // A nonzero error code ends the read with true, leaving only the blocks before
                    // this one in resultData.
                    if (errorCode != 0)
                    {
                        return true;
                    }
                }
                else
                {
                    // With a real connection the motor-error variant is used, and its return value
                    // is ignored. Success is judged from command.Result below.
                    if (Comm != null)
                    {
                        Comm.SendCommandForGetMotorError(command);
                    }
                    errorCode = command.ErrorResultCode;

                    // Only an OK response or an error response lets the read continue. Any other
                    // result, including no reply, returns false.
                    if (CommandResultTypes.OkResponse != command.Result && CommandResultTypes.ErrorResponse != command.Result)
                    {
                        return false;
                    }
                    bool isOk = true;
                    bool isErrorStopMode = false;
                    // Bit 0x0001 or bit 0x0004 of the error code marks error-stop mode. For
                    // example, errorCode 0x05 sets both bits, and 0x04 alone sets one.
                    if ((errorCode & 0x0001) == 0x0001 || (errorCode & 0x0004) == 0x0004)
                    {
                        isOk = false;
                        isErrorStopMode = true;
                    }

                    // An error response whose code has neither stop bit returns false. For
                    // example, ErrorResponse with errorCode 0x02 fails here.
                    if (CommandResultTypes.OkResponse != command.Result && isOk == true)
                    {
                        //エラーステータスがめんどくさいので、OKレスポンスでない限りはfalse返す
                        return false;
                    }

                    // In error-stop mode the method returns true without copying this block, so
                    // resultData keeps only the earlier blocks.
                    if (isErrorStopMode == true)
                    {
                        return true;
                    }
                }



                // Block i goes at offset i times the block length. With 64 values per block, block
                // 3 fills entries 192 to 255.
                for (int j = 0; j < command.ResultData.Length; j++)
                {
                    resultData[i * command.ResultData.Length + j] = command.ResultData[j];
                }
            }

            // Runs only after every block was read. For a MockCom it looks up the matching device
            // by product and serial number.
            if (Comm is MockCom mockCom)
            {
                CyleVik.Device targetDevice = MockManager.Instance.GetMockDevice(mockCom.ProductNo, mockCom.SerialNo);

                // The trigger-read flag is set only when the device exists and uses the moving
                // start trigger, and only for the channel just read.
                if (targetDevice != null && targetDevice.IsUseMovingStartTrigger)
                {
                    targetDevice.SetWaveTriggerReadedFlag(channel);
                }
            }
            // Reached after all size blocks were copied without an early exit.
            return true;
        }

        /// <summary>
        /// システムパラメータ読込(単建)
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <returns></returns>
        public int ReadSystemParameterSingle(int assortment, int no)
        {
            // The method returns -1 both when there is no Comm or the send fails and when any
            // exception is thrown. A successful read returns the device value.
            int result = 0;
            try
            {
                ComSystemParameterReadSingle command = new ComSystemParameterReadSingle(assortment, no, true);
                if (Comm != null && Comm.SendCommand(command))
                {
                    // The command's Value is converted to int with an explicit cast.
                    result = (int)command.Value;
                }
                else
                {
                    result = -1;
                }
            }
            catch
            {
                result = -1;
            }
            return result;
        }

        /// <summary>
        /// オートチューニング
        /// </summary>
        /// <returns></returns>
        public virtual bool AutoTuning(out A7TuningResult.TuningResultMonitors monitor)
        {
            // The base version does no tuning. It returns an empty monitor object and false, so a
            // derived class must override it for real results.
            monitor = new A7TuningResult.TuningResultMonitors();
            return false;
        }
        // アラーム有無を取得
        public virtual bool HasAlarm()
        {
            // AlarmNoMain and AlarmNoSub are updated only when the send succeeds. A false result
            // can therefore mean either no alarm or no communication.
            ComGetCurrentAlarm command = new ComGetCurrentAlarm();
            if (Comm != null && Comm.SendCommand(command))
            {
                this.AlarmNoMain = command.AlarmNoMain;
                this.AlarmNoSub = command.AlarmNoSub;

                return command.HasAlarm;
            }
            return false;
        }
        // アラーム有無を取得({Out引数修正バージョン)
        public virtual bool HasAlarm(ref bool hasAlarm)
        {
            // This overload keeps communication success and alarm state apart: the return value
            // reports the send, and hasAlarm carries the alarm flag.
            ComGetCurrentAlarm command = new ComGetCurrentAlarm();
            if (Comm != null && Comm.SendCommand(command))
            {
                this.AlarmNoMain = command.AlarmNoMain;
                this.AlarmNoSub = command.AlarmNoSub;
                hasAlarm = command.HasAlarm;
                return true;
            }
            // On failure hasAlarm and the alarm numbers keep whatever values they had before the
            // call.
            return false;
        }
        // ニックネーム取得
        public virtual bool GetAmpNickName()
        {
            ComAmpNickName command = new ComAmpNickName();

            // A null Comm counts as success and leaves NickName unchanged.
            if (Comm == null)
            {
                return true;
            }
            else if (!Comm.SendCommand(command))
            {
                // A failed send is logged as abnormal, and NickName keeps its old value.
                P7Log.Print(P7LogTypes.Abnormal, "ニックネーム取得エラー");
                return false;
            }
            // The name is stored only after a successful send.
            this.NickName = command.NickName;
            return true;
        }
        /// <summary>
        /// 通信ログの開始・停止コマンドを送信する
        /// </summary>
        /// <param name="isStart">開始 or 停止</param>
        /// <param name="motor">モータ情報</param>
        /// <param name="judgeByteNo">判定データNo</param>
        /// <param name="judgeByteMask">判定データマスク</param>
        /// <param name="judgeCondition">動作条件</param>
        /// <param name="judgeAfterDataNum">トリガ後経過データ数</param>
        /// <returns>true:成功 false:失敗</returns>
        public bool StartCommunicationLog(bool isStart, Motor motor, byte judgeByteNo = 0xFF,
            byte judgeByteMask = 0x00, byte judgeCondition = 0x00, byte judgeAfterDataNum = 0x00)
        {
            // コマンド作成
            ComCommunicationLog command = new ComCommunicationLog(motor.AxisNo, isStart)
            {
                JudgeByteNo = judgeByteNo,
                JudgeByteMask = judgeByteMask,
                JudgeCondition = judgeCondition,
                JudgeAfterDataNum = judgeAfterDataNum,
            };

            // The axis comes from motor.AxisNo, and the four judge bytes are sent exactly as
            // given. The result is false without a Comm or when the send fails.
            return Comm != null && Comm.SendCommand(command);
        }

        /// <summary>
        /// RTEX32のデータを取得する
        /// </summary>
        /// <param name="phase"></param>
        /// <param name="rxStatus"></param>
        /// <param name="txStatus"></param>
        /// <param name="motor"></param>
        /// <returns></returns>
        public bool GetRtex32Datas(out byte phase, out byte[] rxStatus, out byte[] txStatus, Motor motor)
        {
            // コマンド作成
            ComRTEX32 command = new ComRTEX32(motor.AxisNo);

            // The command is sent before the out values are set. Their defaults are then replaced
            // only when the send succeeded.
            bool isSucceed = Comm != null && Comm.SendCommand(command);
            phase = 0;
            // On failure the caller gets phase 0 and two zero-filled 32-byte arrays. On success
            // the arrays are the command's own, whatever their length.
            rxStatus = new byte[32];
            txStatus = new byte[32];

            if (isSucceed)
            {
                phase = command.Phase;
                rxStatus = command.RxStatus;
                txStatus = command.TxStatus;
            }

            return isSucceed;
        }

        /// <summary>
        /// RTEXのデータを取得する
        /// </summary>
        /// <param name="phase"></param>
        /// <param name="rxStatus"></param>
        /// <param name="txStatus"></param>
        /// <param name="motor"></param>
        /// <returns></returns>
        public bool GetRtexDatas(out byte phase, out byte[] rxStatus, out byte[] txStatus, Motor motor)
        {
            // コマンド作成
            ComRTEX command = new ComRTEX(motor.AxisNo);

            // Works like the 32-byte variant above, but uses the ComRTEX command and 16-byte
            // default arrays.
            bool isSucceed = Comm != null && Comm.SendCommand(command);
            phase = 0;
            rxStatus = new byte[16];
            txStatus = new byte[16];

            if (isSucceed)
            {
                phase = command.Phase;
                rxStatus = command.RxStatus;
                txStatus = command.TxStatus;
            }

            return isSucceed;
        }

        /// <summary>
        /// RTEXコード(6A5E4, 6A5E5, 6A5E6, 6A5E7, 6A5E8, 6A5E9)の値の一覧を取得する。
        /// </summary>
        /// <returns></returns>
        public List<CommonComboxItem> GetRtexCodeList()
        {
            List<CommonComboxItem> commonComboxItemList = new List<CommonComboxItem>();

            // Codes are looked up by ProductNo. A null result gives an empty combo list instead of
            // null.
            List<RtexCode> rtexCodeList = PanatermManager.Instance.GetRtexCodesDB(this.ProductNo);

            if (rtexCodeList == null)
            {
                return commonComboxItemList;
            }

            // The motor type comes from the first child, so Childs must contain at least one
            // entry.
            Motor.MotorType motorType = this.Childs[0].LinearAmpType;

            // For any motor type other than NORMAL, the per-type code table is fetched and passed
            // to ConvertRtexCodeList together with the same list that the loop below reads.
            if (motorType != Motor.MotorType.NORMAL)
            {
                List<MotorTypeRtexCodes> motorTypeRtexCodesList =
                    PanatermManager.Instance.GetMotorTypeRtexCodesDB(this.ProductNo, (byte)motorType);

                if (motorTypeRtexCodesList != null)
                {
                    ConvertRtexCodeList(rtexCodeList, motorTypeRtexCodesList);
                }
            }

            // Each code becomes one combo item, with the code as its value and its name plus unit
            // as its label, in list order.
            foreach (RtexCode rtexCode in rtexCodeList)
            {
                commonComboxItemList.Add(new CommonComboxItem()
                {
                    Value = rtexCode.Code,
                    Label = rtexCode.NameWithUnit
                });
            }

            return commonComboxItemList;
        }

        /// <summary>
        /// 通信ログパラメータ読込
        /// </summary>
        /// <param name="blockNo">読込データブロック番号</param>
        /// <param name="recvData">受信データ</param>
        /// <param name="sendData">送信データ</param>
        /// <param name="motor">モータ情報</param>
        /// <param name="isCompleted">サンプリング完了フラグ</param>
        /// <returns>true:成功 false:失敗</returns>
        public bool ReadCommunicationLog(byte blockNo, out byte[,] recvData, out byte[,] sendData, Motor motor, out bool isCompleted)
        {
            // Both 4 by 16 arrays start zero-filled. They are replaced only when a block is
            // actually returned.
            recvData = new byte[4, 16];
            sendData = new byte[4, 16];

            // コマンド作成
            ComCommunicationLogRead command = new ComCommunicationLogRead(motor.AxisNo, blockNo);

            // Uses the motor-error send variant. A null Comm gives false.
            bool isSendWorked = Comm != null && Comm.SendCommandForGetMotorError(command);

            if (isSendWorked)
            {
                // While the device is still sampling, the call reports success but not completion,
                // and the data arrays stay zero-filled.
                if (command.IsSampling == true)
                {
                    isCompleted = false;
                    return isSendWorked;
                }

                recvData = command.RecvData;
                sendData = command.SendData;
            }

            // isCompleted is also true when the send failed, so callers must check the return
            // value before trusting it.
            isCompleted = true;

            return isSendWorked;
        }

        /// <summary>
        /// ブートバッテリのリフレッシュをできるか
        /// </summary>
        /// <returns></returns>
        public virtual bool CanBootBatteryRefresh()
        {
            // The base version reports that boot battery refresh is not available. Derived classes
            // may override this.
            return false;
        }

        /// <summary>
        /// ブートバッテリのリフレッシュを実行する
        /// </summary>
        /// <returns>true:開始成功 false:開始失敗</returns>
        public bool BootBatteryRefresh()
        {
            // コマンド作成
            ComGeneralPurpose2 command = new ComGeneralPurpose2()
            {
                FuncNo = (byte)0x01
            };

            // コマンド送信
            return Comm != null && Comm.SendCommand(command) && command.ErrorResultCode == 0;
        }

        /// <summary>
        /// ブートバッテリのリフレッシュを強制キャンセルする
        /// </summary>
        /// <returns>true:開始成功 false:開始失敗</returns>
        public bool ForceQuitBatteryRefresh()
        {
            // コマンド作成
            ComGeneralPurpose2 command = new ComGeneralPurpose2()
            {
                FuncNo = (byte)0x02
            };

            // コマンド送信
            return Comm != null && Comm.SendCommand(command) && command.ErrorResultCode == 0;
        }

        /// <summary>
        /// マルチターン原点を動作中に更新する機能
        /// </summary>
        /// <returns></returns>
        public bool ClearMultiTurn()
        {
            // Without a Comm nothing is sent and the method reports failure.
            if (Comm == null)
            {
                return false;
            }

            // コマンド作成
            ComClearMultiTurn command = new ComClearMultiTurn();

            // コマンド送信
            if (!Comm.SendCommand(command))
            {
                return false;
            }

            // A successful send is not enough: the reply must also be an OK response.
            return command.Result == CommandResultTypes.OkResponse;
        }

        /// <summary>
        /// 劣化診断情報読み込み(特定機能用)
        /// </summary>
        /// <param name="motor"></param>
        /// <param name="funkNo"></param>
        /// <param name="info"></param>
        /// <returns></returns>
        public bool GetDiagnosticInfo(Motor motor, int funkNo, out int info)
        {
            // info is read from command.ResultValue whether or not the send succeeded. The
            // randomization and logging below happen after that read.
            info = 0;

            // コマンド作成
            ComGeneralPurpose command = new ComGeneralPurpose(Expansion1Classification.DETERIORATION_DIAGNOSIS)
            {
                FuncNo = Convert.ToByte(funkNo),
                Expansion1 = 9,
                Expansion2 = 0,
                Expansion3 = 0,
                Expansion4 = 0
            };

            // コマンド送信
            bool isSuccess = Comm != null && Comm.SendCommand(command);

            // 受信データ取得
            info = command.ResultValue;

            // =====滑動ビル対応に際してのモック暫定処理======
            // このモック処理は停止状態ではランダムな値が返却されることによりテスト駆動を行いづらいので
            // テストを行う際はMockCommに記載しているデバッグメッセージを出力するようにして下さい。尚、起動タイミングはPanaterm情報の取得からです
            if (Comm is MockCom)
            {
                // The random offsets are applied only when the motor position differs from the
                // last stored position. Otherwise the command's value is returned unchanged.
                if (motor.CurrentPosition != motor.CurrentPositionBefore)
                {
                    //今だけ代替え ランダム値
                    Random rnd = new Random(Environment.TickCount);
                    // Random.Next excludes the upper bound. For example, function 0x01 replaces
                    // the value with 0 to 1022, and function 0x04 adds -10 to 9.
                    if (funkNo == 0x01) //加速・減速度異常検出用機能重み係数
                    {
                        info = rnd.Next(0, 1023);
                    }
                    else if (funkNo == 0x04) //移動平均回数
                    {
                        info = info + rnd.Next(-10, 10);
                    }
                    else if (funkNo == 0x05) //カウント時間
                    {
                        info = info + rnd.Next(-5, 5);
                    }
                    else if (funkNo == 0x06) //設定値
                    {
                        info = info + rnd.Next(-100, 300);
                    }
                    else if (funkNo == 0x07) //比較結果
                    {
                        info = info + rnd.Next(-100, 500);
                    }
                    else if (funkNo == 0x02) //目標非現在差
                    {
                        info = info + rnd.Next(-100, 700);
                    }
                    else//加速度速度、などなど
                    {
                        info = info + rnd.Next(0, 100);
                    }
                }
                // Only function 0x07 stores the current position as the previous one. Calls for
                // other functions made before 0x07 in the same cycle are still randomized, and
                // those made after it are not, until the position changes again.
                if (funkNo == 0x07) //ここを介しているのは比較結果なので、比較結果を回収後、現在位置のBef←Nに
                {
                    motor.CurrentPositionBefore = motor.CurrentPosition;
                }
                //=========================================
            }


            // Failure is logged, but info still holds whatever the command returned.
            if (!isSuccess)
            {
                P7Log.Print(P7LogTypes.Abnormal, "劣化診断情報読み込みエラー");
            }

            return isSuccess;
        }

        /// <summary>
        /// POVによる強制ポジション出力中か
        /// </summary>
        /// <returns></returns>
        public virtual bool IsForceOutput()
        {
            // The base version always reports that no forced output is active. Derived classes may
            // override this.
            return false;
        }
        #endregion メソッド

        #region パラメータ通信

        /// <summary>
        /// パラメータ最大数を取得する。
        /// </summary>
        /// <param name="targetAssrotment"></param>
        /// <param name="maxNo"></param>
        /// <param name="commandResultType"></param>
        /// <returns></returns>
        public bool GetParameterMaxNo(int targetAssrotment, out int maxNo, out CommandResultTypes commandResultType)
        {
            // maxNo stays -1 unless an OK response supplies a value.
            bool result = false;

            maxNo = -1;

            ComGetParameterMaxNo command = new ComGetParameterMaxNo(targetAssrotment);
            if (Comm != null && Comm.SendCommand(command))
            {
                // A successful send counts as success only when the reply is an OK response.
                result = command.Result == CommandResultTypes.OkResponse;

                if (result)
                {
                    maxNo = command.MaxNo;
                }
            }
            // エラーコードが8の場合はエラーではない
            else if ((command.ErrorResultCode = (byte)(command.ErrorResultCode & 0x08)) != 0)
            {
                // When the send fails but bit 0x08 is set in the error code, the method reports
                // success. The condition above also overwrites ErrorResultCode with only that bit,
                // and maxNo stays -1.
                result = true;
            }
            // The command's Result is passed out on every path, including after a failed send.
            commandResultType = command.Result;

            return result;
        }

        /// <summary>
        /// パラメータ安定読込
        /// </summary>
        /// <param name="targetParameterIdList">パラメータIDﾘｽﾄ</param>
        /// <param name="resultParameterList">パラメータ値Pﾘｽﾄ</param>
        /// <returns></returns>
        public bool ReadMultiParameters(int[] targetParameterIdList, out Parameter[] resultParameterList)
        {
            resultParameterList = new Parameter[0];
            // The list is split into chunks of ReadParameterMax ids. A ReadParameterMax of zero
            // would make the index division below throw DivideByZeroException.
            int size = ReadParameterMax;
            // Each id is paired with its position so the grouping below can use the index.
            var postions = targetParameterIdList.Select((item, index) => new { item, index });

            // Ids are grouped by index divided by size, keeping their order. For example, 100 ids
            // with size 40 give chunks of 40, 40 and 20.
            var result =
                postions
                    .GroupBy(x => x.index / size)
                    .Select(g => g.Select(x => x.item).ToList())
                    .ToList();
            var returnVal = true;

            var ps = new List<Parameter>();
            // An empty input list gives no chunks, so the method returns true with an empty array.
            foreach (var list in result)
            {
                Parameter[] tmp;
                CommandResultTypes commandResultTypes;
                // Each chunk is read by the three-argument overload. That overload rejects more
                // than ReadParameterMax ids, which the chunking above prevents.
                if (ReadMultiParameters(list.ToArray(), out tmp, out commandResultTypes))
                {
                    ps.AddRange(tmp);
                }
                else
                {
                    // The first failing chunk stops the loop. Results from chunks that succeeded
                    // earlier are still returned, together with false.
                    returnVal = false;
                    break;
                }
            }
            resultParameterList = ps.ToArray();
            return returnVal;
        }

        /// <summary>
        /// パラメータ安定読込
        /// </summary>
        /// <param name="targetParameterIdList">パラメータIDﾘｽﾄ</param>
        /// <param name="resultParameterList">パラメータ値Pﾘｽﾄ</param>
        /// <param name="commandResultType">コマンド実行結果</param>
        /// <returns>true：成功,false：失敗</returns>
        public bool ReadMultiParameters(int[] targetParameterIdList, out Parameter[] resultParameterList, out CommandResultTypes commandResultType)
        {
            // This flag selects between the C7 command classes and the older ones for both user
            // and system reads.
            bool isSecurityFirm = SeriesInfo.Instance.IsParameterRWCommandEx(this.ProductNo);

            bool hasUser = false;       //ユーザパラメータがあるか
            bool hasSystem = false;     //システムパラメータがあるか
            bool isErrorOccured = false;   // 通信が失敗したか
            // This array of ReadParameterMax null entries is what callers receive on error, and
            // also on an empty input list.
            resultParameterList = new Parameter[ReadParameterMax];
            var userParameterIdList = new List<int>();      //ユーザパラメータリスト
            var systemParameterIdList = new List<int>();    //システムパラメータリスト
            // This value is returned unchanged when Comm is null or when the input list is empty.
            commandResultType = CommandResultTypes.CommandNotPossible;

            if (Comm == null)
            {
                return false;
            }
            // More ids than one command can carry are rejected with DataValueError before anything
            // is sent.
            if (targetParameterIdList.Count() > ReadParameterMax)
            {
                commandResultType = CommandResultTypes.DataValueError;
                return false;
            }

            foreach (var id in targetParameterIdList)
            {
                var ass = Parameter.GetAnssrotment(id);
                // An assortment up to USERPARAMFINALNUMBER marks a user parameter. Anything above
                // it is a system parameter. Each group keeps its input order.
                if (Parameter.GetAnssrotment(id) <= USERPARAMFINALNUMBER)
                {
                    //ユーザパラメータ
                    hasUser = true;
                    userParameterIdList.Add(id);
                }
                else
                {
                    //システムパラメータ
                    hasSystem = true;
                    systemParameterIdList.Add(id);
                }
            }
            //分類で仕分けた配列
            var userArray = userParameterIdList.ToArray();
            var systemArray = systemParameterIdList.ToArray();
            //結果
            var userResult = new List<Parameter>();
            var systemResult = new List<Parameter>();
            var results = new List<Parameter>();

            //ユーザパラメータ
            if (hasUser)
            {
                //40パラメータ用の対策（無駄なループを防止のため、ここの中に埋め込んでるが、ループ回数が1度きりなため
                //ここに埋め込む必要はないと思われる。気になるなら切り出して良い）
                //そのため変数名も冗長になってる。
                if (userArray.Count() < ReadParameterMax)
                {
                    // Short user lists are padded with the filler id 255255000 up to
                    // ReadParameterMax entries. For example, 3 user ids with a maximum of 40 get
                    // 37 fillers.
                    var userArray40Tmp = new int[ReadParameterMax];

                    //空いている部分を埋める
                    var userArray40RePlace = new List<int>(userArray);
                    for (int i = userArray.Count(); i < ReadParameterMax; i++)
                    {
                        userArray40RePlace.Add(255255000);
                    }
                    userArray = userArray40RePlace.ToArray();
                }

                CommandBase command;
                if (isSecurityFirm)
                {
                    // The C7 command takes a List of ids, while the older command takes an array.
                    command = new ComC7ReadUserParameters(userArray.ToList());
                }
                else
                {
                    command = new ComReadUserParameters() { TargetParameterIdList = userArray };
                }

                // Comm was already checked above, so only a failed send leads to the else branch.
                if (Comm != null && Comm.SendCommand(command))
                {
                    // モックで特にエラーを出す設定の場合はエラー系とする。
                    if (this.IsMock && (command.ErrorResultCode & 0x80) == 0x80)
                    {
                        isErrorOccured = true;
                    }
                    else
                    {
                        // Any reply other than an OK response marks the read as failed, and the
                        // results are not copied.
                        isErrorOccured |= command.Result != CommandResultTypes.OkResponse;
                        if (!isErrorOccured)
                        {
                            userResult = new List<Parameter>(isSecurityFirm == false ?
                                ((ComReadUserParameters)command).ResultParameterList :
                                ((ComC7ReadUserParameters)command).ResultParameterList);

                            // When there are only user ids, the result is cut to the requested
                            // count, which drops the entries read for filler ids.
                            if (!hasSystem)
                            {
                                //システムパラメータがなかった場合
                                //必要なパラメータ数だけ、値を渡す
                                resultParameterList = new Parameter[userParameterIdList.Count];
                                for (int i = 0; i < userParameterIdList.Count; i++)
                                {
                                    resultParameterList[i] = userResult[i];
                                }
                            }
                        }
                    }
                }
                else
                {
                    // 通信に失敗した場合
                    // 例 : 通信エラー, IsBusyでの制御
                    isErrorOccured = true;
                }

                // The user command's Result is combined bitwise with the current value after every
                // attempt, whether it succeeded or failed.
                commandResultType |= command.Result;
            }

            //システムパラメータ
            if (hasSystem)
            {
                CommandBase command;

                //40パラメータ用の対策（無駄なループを防止のため、ここの中に埋め込んでるが、ループ回数が1度きりなため
                //ここに埋め込む必要はないと思われる。気になるなら切り出して良い）
                //そのため変数名も冗長になってる。
                if (systemArray.Count() < ReadParameterMax)
                {
                    // System ids are padded with the same filler id up to ReadParameterMax.
                    var systemArray40Tmp = new int[ReadParameterMax];

                    //空いている
                    var systemArray40RePlace = new List<int>(systemArray);
                    for (int i = systemArray.Count(); i < ReadParameterMax; i++)
                    {
                        systemArray40RePlace.Add(255255000);
                    }
                    systemArray = systemArray40RePlace.ToArray();
                }
                if (isSecurityFirm)
                {
                    command = new ComC7ReadSystemParameters(systemArray.ToList());
                }
                else
                {
                    command = new ComReadSystemParameters() { TargetParameterIdList = systemArray };
                }

                // The system read is also sent when the user read has already failed. Its failure
                // only adds to the error state.
                if (Comm != null && Comm.SendCommand(command))
                {
                    // モックで特にエラーを出す設定の場合はエラー系とする。
                    if (this.IsMock && (command.ErrorResultCode & 0x80) == 0x80)
                    {
                        isErrorOccured = true;
                    }
                    else
                    {
                        // |= keeps an earlier user-read error, so a later successful system reply
                        // cannot clear it.
                        isErrorOccured |= command.Result != CommandResultTypes.OkResponse;
                        if (!isErrorOccured)
                        {
                            systemResult = new List<Parameter>(isSecurityFirm == false ?
                                ((ComReadSystemParameters)command).ResultParameterList :
                                ((ComC7ReadSystemParameters)command).ResultParameterList);
                            // When there are only system ids, the result is cut to the requested
                            // count in the same way.
                            if (!hasUser)
                            {
                                //ユーザパラメータがなかった場合
                                //必要なパラメータ数だけ、値を渡す
                                resultParameterList = new Parameter[systemParameterIdList.Count];
                                for (int i = 0; i < systemParameterIdList.Count; i++)
                                {
                                    resultParameterList[i] = systemResult[i];
                                }
                            }
                        }
                    }
                }
                else
                {
                    // 通信に失敗した場合
                    // 例 : 通信エラー, IsBusyでの制御
                    commandResultType |= command.Result;
                    isErrorOccured = true;
                }
            }

            bool isMixed = false;
            if (isSecurityFirm)
            {
                // Both branches give the same outcome: true only when user and system ids are both
                // present.
                isMixed = (hasUser ? 1 : 0) + (hasSystem ? 1 : 0) >= 2;
            }
            else
            {
                isMixed = hasUser && hasSystem;
            }
            // For a mixed list the user results come first, then the system results. For example,
            // the input [system A, user B] returns [B, A], not input order.
            if (!isErrorOccured && isMixed)
            {
                //システムとユーザ両方あっとき
                resultParameterList = new Parameter[userParameterIdList.Count + systemParameterIdList.Count];
                for (int i = 0; i < userParameterIdList.Count; i++)
                {
                    resultParameterList[i] = userResult[i];
                }
                for (int i = userParameterIdList.Count; i < userParameterIdList.Count + systemParameterIdList.Count; i++)
                {
                    resultParameterList[i] = systemResult[i - userParameterIdList.Count];
                }
            }

            // Success means neither read reported an error. An empty input list also returns true.
            return !isErrorOccured;
        }

        /// <summary>
        /// 初期設定パラメータの読込
        /// </summary>
        /// <param name="targetParameterIdList">パラメータIDリスト</param>
        /// <param name="resultParameterList">パラメータ値リスト</param>
        /// <param name="errorCode">エラーコード</param>
        /// <returns>true：成功,false：失敗</returns>
        public bool ReadInitParameters(int[] targetParameterIdList, out Parameter[] resultParameterList, out byte errorCode)
        {
            bool result = false;
            int targetParameterIdLengh = targetParameterIdList.Count();
            resultParameterList = new Parameter[ReadParameterMax];
            // errorCode stays 0xff on every early return, because no command has been built yet.
            errorCode = 0xff;

            //最終アサートユーザーパラメータのみ取得可能
            foreach (var id in targetParameterIdList)
            {
                // Any id above USERPARAMFINALNUMBER makes the whole read fail. Only user
                // parameters can be read here.
                if (Parameter.GetAnssrotment(id) > USERPARAMFINALNUMBER)
                {
                    return false;
                }
            }

            // More ids than ReadParameterMax also fail without sending anything.
            if (targetParameterIdList.Count() > ReadParameterMax)
            {
                return false;
            }
            // Shorter lists are padded with the filler id 255255000 so the command always carries
            // ReadParameterMax ids.
            if (targetParameterIdList.Count() < ReadParameterMax)
            {
                var read40Arrary = new int[ReadParameterMax];

                //空いている
                var read40List = new List<int>(targetParameterIdList);
                for (int i = targetParameterIdList.Count(); i < ReadParameterMax; i++)
                {
                    read40List.Add(255255000);
                }
                targetParameterIdList = read40List.ToArray();
            }

            ComReadInitParameters command = new ComReadInitParameters() { TargetParameterIdList = targetParameterIdList };
            if (Comm != null && Comm.SendCommand(command))
            {
                // モックで特にエラーを出す設定の場合はエラー系とする。
                if (this.IsMock && (command.ErrorResultCode & 0x80) == 0x80)
                {
                    result = false;
                }
                else
                {
                    result = command.Result == CommandResultTypes.OkResponse;
                    if (result)
                    {
                        // The original id count, saved before padding, trims the filler entries
                        // from the result.
                        resultParameterList = new Parameter[targetParameterIdLengh];
                        for (int i = 0; i < targetParameterIdLengh; i++)
                        {
                            resultParameterList[i] = command.ReadPatameterList[i];
                        }
                    }
                }
            }
            else
            {
                result = false;
            }

            // The command's error code is passed out even when the send or the response failed.
            errorCode = command.ErrorResultCode;

            return result;
        }
        #endregion パラメータ通信
    }
}
