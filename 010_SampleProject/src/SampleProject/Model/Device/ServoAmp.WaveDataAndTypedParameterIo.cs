/*
 * Handles the amplifier's parameter traffic and its waveform capture over the Comm link. It reads
 * and writes single parameters to user or system RAM and EEPROM, reads parameter lists in batches,
 * arms and polls a four-channel waveform measurement, and counts active alarms and warnings
 * against database lists from PanatermManager. Capture works in steps: SetWaveGraphic writes the
 * measurement settings, GetWaveGraphic reads them back, and GetWaveGraphicData is called
 * repeatedly until the amplifier reports a finished sample. GetWaveGraphicData then turns the raw
 * counts into timed, scaled points and appends them to WaveGraphicDataList. Parameter routines
 * share Childs[0], the motor whose display and ROM lists they update, and each method here that
 * sends a command directly returns false when Comm is null.
 */
using Newtonsoft.Json;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Alarm;
using SampleProject.Model.ElectronicGear;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.UserControls;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.ViewModel.FrequencyCharacteristic;
using SampleProject.ViewModel.WaveGraphic;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using static SampleProject.Model.WaveGraphic.WaveGraphicData;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// サーボアンプの情報を保持する。
    /// 
    /// 
    /// </summary>
    public partial class ServoAmp : ViewModel.ViewModelBase, UserControls.Pt7DeviceTree.IDeviceTreeItem
    {
        #region Protected Methods

        /// <summary>
        /// Fft取得完了チェック
        /// </summary>
        protected virtual bool CheckFFTSamplingFinished(out bool isSampling, out FftErrorFactor fftErrorFactor)
        {
            // The base version reports that sampling is still running, gives ConnectionFaildError
            // as the factor and returns true; the method is virtual, so a subclass can supply its
            // own completion check.
            isSampling = true;
            fftErrorFactor = FftErrorFactor.ConnectionFaildError;

            return true;
        }

        /// <summary>
        /// ParameterインスタンスのValue値設定
        /// （※ロータリーLinearTypeが変わったときのUpdateLinearParameters関数時にのみ使用）
        /// </summary>
        /// <param name="src">コピー元</param>
        /// <param name="dest">コピー先</param>
        protected void CopyParameterValue(List<Parameter> src, List<Parameter> dest, int id)
        {
            // Both lists are searched by Id separately, so they need not share an order; if either
            // lacks the id, nothing is copied and dest keeps its value.
            Parameter paramSrc = src.Where(x => x.Id == id).FirstOrDefault();
            Parameter paramDest = dest.Where(x => x.Id == id).FirstOrDefault();

            if (paramSrc != null && paramDest != null)
            {
                paramDest.Value = paramSrc.Value;
            }
        }

        /// <summary>
        /// 波形グラフのDBデータを設定
        /// </summary>
        protected void SetWaveGraphicItemsDB(Motor.MotorType motorType)
        {
            // The item list depends on both the product and the motor type, which is why
            // UpdateLinearAmpMotorType calls this again whenever the linear motor type changes.
            List<WaveGraphItem> waveGraphItems = PanatermManager.Instance.GetWaveGraphItemDB(ProductNo, motorType);

            // Outside maker mode, entries flagged IsMaker are dropped; a null result from the
            // database stays null rather than becoming an empty list.
            if (!PanatermManager.Instance.IsMakerMode)
            {
                // マーカーモード意外はフィルタリング
                this.WaveGraphItems = (waveGraphItems != null) ?
                                       waveGraphItems.Where(w => !w.IsMaker).ToList() :
                                       null;
            }
            else
            {
                this.WaveGraphItems = waveGraphItems;
            }
        }

        /// <summary>
        /// 波形測定のパラメータを取得する。
        /// ※現状はサブクラスから　※現状はサブクラスから呼び出されることを想定しています。
        /// </summary>
        protected virtual bool GetWaveGraphic(WaveGraphicParameter waveGraphicParameter)
        {
            // The caller's measurement parameter is sent with Mode set to Read, so the amplifier
            // answers with its current waveform settings.
            ComWaveGraphicMeasurement command = new ComWaveGraphicMeasurement()
            {
                SendParameter = waveGraphicParameter.MeasurementParameter
            };
            command.SendParameter.Mode = WaveGraphicMode.Read;
            bool ret = (Comm != null) ? Comm.SendCommand(command) : false;

            if (ret)
            {
                // With the mock link there is no real reply to parse, so the first preset entry
                // from the database is loaded into the caller's parameter instead; with no preset
                // data the parameter is left as it was and true is still returned.
                if (Comm is MockCom)
                {
                    var dbParam = PanatermManager.Instance.GetPresetDataInfoDB(ProductNo);
                    if (dbParam != null)
                    {
                        waveGraphicParameter.MeasurementParameter.SetPresetData(dbParam[0]);

                        return ret;
                    }
                    else
                    {
                        return ret;
                    }
                }
                else
                {
                    // With a real link, the caller's measurement parameter is replaced by a new
                    // object built from the received reply.
                    waveGraphicParameter.MeasurementParameter = new WaveGraphicMeasurementParameter(command.RecvParameter);
                    return ret;

                }
            }
            else
            {
                // On failure the caller's parameter is not replaced, and false is returned after
                // logging.
                P7Log.Print(P7LogTypes.Abnormal, "測定データの取得に失敗", 1);
                return ret;
            }
        }

        /// <summary>
        /// 波形測定の状態を初期化する。
        /// </summary>
        protected virtual void InitWaveMeasurementStatus()
        {
            // The backing field is written directly, so the property setter does not run; both the
            // status and its display text are announced here by hand.
            waveMeasurementStatus = SampleProject.UserControls.Pt7DeviceTree.WaveMeasurementStatus.Non;

            OnPropertyChanged(() => WaveMeasurementStatus);
            OnPropertyChanged(() => WaveMeasurementStatusText);
        }

        /// <summary>
        /// 波形測定のパラメータを設定する。
        /// ※現状はサブクラスから呼び出されることを想定しています。
        /// </summary>
        protected virtual bool SetWaveGraphic()
        {
            // Counterpart of GetWaveGraphic: the current WaveGraphicParameter settings are sent
            // with Mode set to Write; the result is false when Comm is null or the send fails.
            ComWaveGraphicMeasurement command = new ComWaveGraphicMeasurement()
            {
                SendParameter = WaveGraphicParameter.MeasurementParameter
            };
            command.SendParameter.Mode = WaveGraphicMode.Write;
            return (Comm != null) ? Comm.SendCommand(command) : false;
        }

        /// <summary>
        /// 波形測定結果を取得する。
        /// ※現状はサブクラスから呼び出されることを想定しています。
        /// </summary>
        protected virtual void GetWaveGraphicData(object sender, PollingEventArgs arg)
        {
            // Four channels of 1024 samples each; each row is filled by one
            // SplitReadingWaveGraphic call for that channel.
            int[,] data = new int[4, 1024];

            bool result = true;
            bool isMeasuring = false;

            // After the loop, crc holds the value from the last channel read, and that value is
            // stored with the measurement.
            ulong crc = 0;
            for (byte i = 0; i < data.GetLength(0); i++)
            {
                ulong tmpCrc;
                int[] d;
                byte state;

                var ret = this.SplitReadingWaveGraphic(i, out tmpCrc, out d, out state);
                crc = tmpCrc;

                // Bits 0x01 and 0x04 mean the device is still busy; the first channel reporting
                // either ends the loop, and the code below then returns without building data, so
                // the next poll tries again. The trigger wait (0x04) is checked first and wins
                // when both bits are set.
                if (ret)
                {
                    // サンプリング済み　OR　トリガ一待ち
                    if ((state & 0x01) != 0x00 || (state & 0x04) != 0x00)
                    {
                        result = true;
                        isMeasuring = true;

                        if ((state & 0x04) != 0x00)
                        {
                            this.WaveMeasurementStatus = UserControls.Pt7DeviceTree.WaveMeasurementStatus.Trigger;
                        }
                        else if ((state & 0x01) != 0x00)
                        {
                            this.WaveMeasurementStatus = UserControls.Pt7DeviceTree.WaveMeasurementStatus.Sampling;
                        }
                        else
                        {
                            this.WaveMeasurementStatus = WaveMeasurementStatus.Non;
                        }
                        break;
                    }
                }

                // A failed read or any of these bits ends the whole measurement, and channels
                // already copied are discarded.
                if (!ret ||                   // 通信に失敗　OR
                    (state & 0x02) != 0x00 || // サンプリング対象の軸がない　OR
                    (state & 0x08) != 0x00 || // トリガが発動したがサンプリング失敗 OR
                    (state & 0x10) != 0x00 || // 波形測定の計測が間に合わなかった場合（観測中の軸への操作が多い） OR
                    (state & 0x20) != 0x00 || // サンプリング中に中断したためサンプリング失敗 OR
                    (state & 0x40) != 0x00 || // サンプリングエラーで失敗 OR
                    (state & 0x80) != 0x00)   // 計測がオーバーフロー状態で失敗
                {
                    result = false;
                    this.WaveMeasurementStatus = UserControls.Pt7DeviceTree.WaveMeasurementStatus.Error;
                    break;
                }

                // Copies this channel's returned samples into its row of the buffer.
                for (int j = 0; j < d.Length; j++)
                {
                    data[i, j] = d[j];
                }
            }

            // Error path: all measuring flags are cleared and reading stops with false, so no data
            // is added and the receive event is not raised.
            if (!result)
            {
                IsMeasurementCompleted = false;
                IsMeasuring = false;

                IsMeasuringFromA7Tuning = false;
                IsMeasuringFromAITuning = false;
                // 測定終了
                StopReadingWaveGraphic(false);
                return;
            }

            // サンプリング中の場合は処理を行わない
            if (isMeasuring)
            {
                return;
            }

            // All channels finished sampling; the raw counts now become a new WaveGraphicData
            // stamped with the current time and the last CRC.
            WaveGraphicData waveGraphicData = new WaveGraphicData(WaveGraphicData.DataType.Measurement, 0, DisplayName,
                                                                  DateTime.Now, crc, ProductNo, SequenceNo);

            for (byte i = 0; i < data.GetLength(0); i++)
            {
                // The item list is looked up for the motor type of Childs[0]; with no list, no
                // channels are added at all.
                List<WaveGraphItem> items = PanatermManager.Instance.GetWaveGraphItemDB(ProductNo, Childs[0].LinearAmpType);

                if (items != null)
                {
                    // 波形表示の補正値を取得（設定値の逆補正を行うため）
                    ushort channelCode = WaveGraphicParameter.MeasurementParameter.Channels[i];

                    // サンプリング対象がない場合は除外
                    if (channelCode != WaveGraphicMeasurementParameter.UnUsed)
                    {
                        // Channels[i] is the code configured for row i; rows marked UnUsed produce
                        // no entry in DataList.
                        waveGraphicData.DataList.Add(channelCode, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());

                        double scaling = 0d;
                        // Digital signal channels keep their raw values (scale 1); every other
                        // code needs a matching WaveGraphItem from the database to supply its
                        // Scaling.
                        if (channelCode == WaveGraphicMeasurementParameter.DigitalSignal)
                        {
                            scaling = 1d;
                        }
                        else
                        {
                            WaveGraphItem item = items.Where(x => x.Id == channelCode).FirstOrDefault();
                            // If the database has no item for the code, the empty list added above
                            // stays in DataList and the channel gets no points.
                            if (item == null)
                            {
                                //フロントのDBにx軸データが存在しないときの対策
                                continue;
                            }
                            scaling = item.Scaling;
                        }

                        // The time step per point is SamplingCycle divided by one million; e.g. a
                        // SamplingCycle of 500 gives 0.0005 per point, so the 1024 points run from
                        // 0 to 0.5115.
                        double plot = WaveGraphicParameter.BootParameter.SamplingCycle / 1000.0 / 1000.0;
                        double currentPlotValue = 0d;
                        for (int j = 0; j < 16; j++) // ポイント連続表示で区切られた 16 回分の集合で読み出す
                        {
                            for (int k = 0; k < 64; k++) // 1 回で返ってくる最大の 64 要素分の配列
                            {
                                // The sample index j*64+k walks the row in order, so j=2, k=5
                                // reads data[i,133]; each raw value is multiplied by the channel's
                                // scaling.
                                WaveGraphicMeasurementGraphItem.MeasurementData mData = new WaveGraphicMeasurementGraphItem.MeasurementData()
                                {
                                    Time = currentPlotValue,
                                    Value = data[i, j * 64 + k] * scaling
                                };

                                waveGraphicData.DataList[channelCode].Add(mData);

                                currentPlotValue += plot;
                            }
                        }
                    }
                }
            }

            // The motor type used for the item lookup is stored on the parameter before it is
            // attached to the data, so the saved settings show which item list applied.
            WaveGraphicParameter.MotorType = Childs[0].LinearAmpType;

            // The data gets a new WaveGraphicParameter built from the current one, not the live
            // instance itself.
            waveGraphicData.WaveGraphicParameter = new WaveGraphicParameter(this.WaveGraphicParameter);

            // インデックスの設定
            int currentIndex = 1;
            // Walking back from the newest entry, each entry whose Index is below its position (1,
            // 2, 3, ...) is raised by one; the walk stops at the first entry already at or above
            // its position. Example: newest-first indices 0, 1, 5 become 1, 2, 5, since 5 >= 3
            // ends the loop.
            foreach (WaveGraphicData d in WaveGraphicDataList.AsEnumerable().Reverse())
            {
                if (d.Index >= currentIndex++)
                {
                    break;
                }

                d.Index = d.Index + 1;
            }

            WaveGraphicDataList.Add(waveGraphicData);

            IsMeasurementCompleted = true;

            // シングルショットならここで終了
            if (IsSingleTrigger)
            {
                // In single-trigger mode, the parameter snapshot is attached to the data and
                // reading stops as a success.
                SetWaveGraphicBindingParameters(waveGraphicData);

                StopReadingWaveGraphic(true);
            }
            else
            {
                // In continuous mode, SetWaveGraphicParameter re-arms the measurement, and a
                // failure stops reading with false; the receive event below is raised in both
                // modes, even when re-arming fails.
                if (!SetWaveGraphicParameter())
                {
                    StopReadingWaveGraphic(false);
                }
            }
            //イベントを呼ぶ
            CallReceiveWaveGraphicEvent();
        }

        /// <summary>
        /// アラームの数のセット。
        /// ※現状はサブクラスから呼び出されることを想定しています。
        /// </summary>
        protected void SetAlarmCount()
        {
            // 引数のチェック
            if (this.AlarmAndWarnings == null || this.AlarmAndWarnings.AlarmList == null || this.AlarmAndWarnings.SimultaneousAlarmList == null)
            {
                // With no alarm data, the count is reset to zero rather than left at its old
                // value.
                this.AlarmCount = 0;
                return;
            }

            // アラームの数
            int cntAlarm = 0;

            // 一番最初のアラーム情報を決める
            int alarmNoMain = -1, alarmNoSub = -1, alarmNoSubSub = -1;

            // メインアラームが発生しているときは、アラーム数に加算して、アラーム情報を取得する
            if (AlarmAndWarnings.AlarmList[0].AlarmNoMain > 0)
            {
                // The current main alarm counts once; its main, sub and factor numbers are kept so
                // the same alarm is not counted again when it also appears in the simultaneous bit
                // fields.
                cntAlarm++;
                alarmNoMain = AlarmAndWarnings.AlarmList[0].AlarmNoMain;
                alarmNoSub = AlarmAndWarnings.AlarmList[0].AlarmNoSub;
                alarmNoSubSub = AlarmAndWarnings.AlarmList[0].AlarmNoFactor;
            }

            // DBからアラームと警告のリストを取得しする
            List<DeviceNotificationItem> alarms = PanatermManager.Instance.GetAlarmsFromDbByProductNo(ProductNo);

            // 同時アラームは、アラーム配列
            for (int i = 0; i < AlarmAndWarnings.SimultaneousAlarmList.Length; i++)
            {
                // Each simultaneous entry covers 64 database bits: SoftErr's 32 bits map to Bit
                // values i*64+0..31 and HardErr's to i*64+32..63. Example: in entry 1, soft bit 3
                // looks up Bit 67 and hard bit 3 looks up Bit 99.
                BitArray ba = new BitArray(new int[] { AlarmAndWarnings.SimultaneousAlarmList[i].SoftErr });

                // ソフトアラーム・・・32個のbit
                for (int j = 0; j < ba.Length; j++)
                {
                    if (ba[j])
                    {
                        var alarm = alarms.Where(x => x.Bit == i * 64 + j).FirstOrDefault();
                        if (alarm != null && alarm.Bit >= 0)
                        {
                            // A soft alarm is left out only when its main, sub and sub-sub numbers
                            // all match the current main alarm.
                            if (alarm.AlarmMainNo != alarmNoMain || alarm.AlarmSubNo != alarmNoSub || alarm.AlarmSubSubNo != alarmNoSubSub)
                            {
                                cntAlarm++;
                            }
                        }
                    }
                }

                BitArray baHard = new BitArray(new int[] { AlarmAndWarnings.SimultaneousAlarmList[i].HardErr });

                // ハードアラーム・・・32個のbit
                for (int j = 0; j < baHard.Length; j++)
                {
                    if (baHard[j])
                    {
                        var alarm = alarms.Where(x => x.Bit == i * 64 + j + 32).FirstOrDefault();
                        if (alarm != null && alarm.Bit >= 0)
                        {
                            // Hard alarms are compared on main and sub numbers only, so one that
                            // differs from the current alarm only in its factor number is still
                            // left out.
                            if (alarm.AlarmMainNo != alarmNoMain || alarm.AlarmSubNo != alarmNoSub)
                            {
                                cntAlarm++;
                            }
                        }
                    }
                }
            }
            this.AlarmCount = cntAlarm;
        }

        /// <summary>
        /// 警告の数のセット。
        /// ※現状はサブクラスから呼び出されることを想定しています。
        /// </summary>
        protected void SetWarningCount()
        {
            // 引数のチェック
            if (this.AlarmAndWarnings == null)
            {
                // As in SetAlarmCount, missing data resets the count to zero.
                this.WarningCount = 0;
                return;
            }

            // 警告の数
            int cntWarning = 0;

            // 現在の警告があるときは、警告数に加算する
            if (AlarmAndWarnings.CurrentWarning > 0)
            {
                // The current warning counts once; below, any flagged warning whose number equals
                // it is skipped so it is not counted twice.
                cntWarning++;
            }

            // Each set bit i in WarningFlg is matched with the database warning whose Bit is i.
            BitArray warningBitArray = new BitArray(AlarmAndWarnings.WarningFlg);

            // DBから警告のリストを取得しする
            List<DeviceNotificationItem> warnings = PanatermManager.Instance.GetWarningsFromDbByProductNo(ProductNo);

            // 警告
            for (int i = 0; i < warningBitArray.Length; i++)
            {
                if (warningBitArray[i])
                {
                    var warning = warnings.Where(x => x.Bit == i).FirstOrDefault();
                    // WarningNo is parsed as hexadecimal before the comparison, e.g. "A1" becomes
                    // 161 and is compared with CurrentWarning.
                    if (warning != null && warning.Bit >= 0 && Convert.ToByte(warning.WarningNo, 16) != AlarmAndWarnings.CurrentWarning)
                    {
                        cntWarning++;
                    }
                }
            }

            this.WarningCount = cntWarning;
        }

        /// <summary>
        /// 波形計測終了後のパラメータ設定
        /// </summary>
        /// <param name="data"></param>
        protected void SetWaveGraphicBindingParameters(WaveGraphicData data, bool isReadParams = true)
        {
            // データがなかったらそもそも設定もできないけどNullのままではアクセスして落ちそうなので用心のため
            if (data == null)
            {
                // Null data is logged as abnormal and otherwise ignored.
                P7Log.Print(P7LogTypes.Abnormal, "波形測定データが存在しない状態でパラメータ読み込み処理が呼ばれた", 1);
                return;
            }

            // すでにあったら読み込まない
            if (data.Parameters.Count == 0)
            {
                // Parameters are captured only once per measurement; if the list already has
                // entries the call does nothing, so a later call cannot overwrite the saved
                // snapshot.
                P7Log.Print(P7LogTypes.Normal, "Parameter読み込み処理実施", 1);

                if (isReadParams)
                {
                    // When isReadParams is true, ReadParameters(false, null) runs before the
                    // snapshot; when it is false, the snapshot takes whatever the motor's display
                    // list already holds.
                    ReadParameters(false, null);
                }

                // Each display parameter of Childs[0] is stored in the data as a LightParameter.
                foreach (Parameter param in Childs[0].DisplayParameters)
                {
                    // Readしたらそのままのものを設定
                    data.Parameters.Add(new LightParameter(param));
                }
            }
        }

        /// <summary>
        /// IComの取得
        /// </summary>
        /// <returns></returns>
        protected ICom GetCom()
        {
            return Comm;
        }

        /// <summary>
        /// ProductNo取得
        /// </summary>
        /// <returns>ProductNo</returns>
        protected string GetProductNo()
        {
            return ProductNo;
        }

        /// <summary>
        /// SequenceNo取得
        /// </summary>
        /// <returns>SequenceNo</returns>
        protected int GetSequenceNo()
        {
            return SequenceNo;
        }

        /// <summary>
        /// DisplayName取得
        /// </summary>
        /// <returns>DisplayName</returns>
        protected string GetDisplayName()
        {
            return DisplayName;
        }

        /// <summary>
        /// 電子ギヤオブジェクト生成
        /// </summary>
        protected void CreateElectronicGearSetting()
        {
            // The object is built on the first call only; later calls keep it as it is.
            if (this.ElectronicGearSetting != null)
            {
                //既に作成済
                return;
            }

            //電子ギヤオブジェクト生成
            this.ElectronicGearSetting = ElectronicGearSettingFactory.Create(this);
        }

        /// <summary>
        /// 周波数特性パラメータオブジェクト生成
        /// </summary>
        protected void CreateFrequencyParameter()
        {
            if (this.FrequencyParameter != null)
            {
                //既に作成済
                return;
            }

            // Built from the product number and from whether SeriesInfo counts the product as A6.
            this.FrequencyParameter = new FrequencyParameter(ProductNo, SeriesInfo.Instance.IsA6(ProductNo));
        }
        #endregion

        #region Private Methods / Event

        private void UpdateLinearAmpMotorType()
        {
            // Childs[0] is the motor whose LinearAmpType and parameter lists this amplifier keeps
            // in step.
            Motor motor = this.Childs[0];

            //ロータリータイプ
            if (!SeriesInfo.Instance.IsLinearAmp(ProductNo))
            {
                // Non-linear products are set to Basic and return early, so no change handling and
                // no ChangeLinearProperty call runs for them.
                motor.LinearAmpType = Motor.MotorType.Basic;
                return;
            }

            //リニアタイプ時、注意！ 固定は Basic と AcOnly
            Motor.MotorType currentType = motor.LinearAmpType;
            // The motor type comes from the display parameter with Assrotment 9 and No 0: a
            // missing parameter gives Basic, 0 gives Liner, and any other value is cast through
            // its low byte, e.g. 0x102 gives (MotorType)2.
            Parameter param = motor.DisplayParameters.Where(x => x.Assrotment == 9 && x.No == 0).FirstOrDefault();
            if (param == null)
            {
                motor.LinearAmpType = Motor.MotorType.Basic;
            }
            else if (param.Value == 0)
            {
                motor.LinearAmpType = Motor.MotorType.Liner;
            }
            else
            {
                motor.LinearAmpType = (Motor.MotorType)((byte)param.Value);
            }

            // Only an actual change runs the parameter update, the
            // UpdateLinearMotorAmpTypeEventHandler event and the reload of waveform items for the
            // new type.
            if (motor.LinearAmpType != currentType)
            {
                UpdateLinearParameters();

                // Invoke AmpView.xaml.cs -ServoAmp_UpdateLinearMotorAmpType( ServoAmp ))
                UpdateLinearMotorAmpTypeEventHandler?.Invoke(this);

                // データベースから波形グラフ項目を取得
                SetWaveGraphicItemsDB(motor.LinearAmpType);
            }

            // ChangeLinearProperty is called whenever the parameter exists, whether or not the
            // type changed.
            if (param != null)
            {
                // Basic から AcOnly のみ差しているかチェック
                motor.ChangeLinearProperty(param.Value);
            }
        }

        /// <summary>
        /// Readによりrom,ramのパラメータ値を取得し、displayにコピー
        /// </summary>
        /// <returns></returns>
        private bool ReadParameters(List<Parameter> parameters, bool isOverWrite, Func<Parameter, bool> filter = null)
        {
            // Without a link or while offline, nothing is read and false is returned.
            if (Comm == null || !this.IsOnline)
            {
                return false;
            }

            if (filter == null)
            {
                // The default filter keeps top-level (ParentId below zero), enabled parameters.
                filter = p => p.ParentId < 0 && p.IsEnable;
            }

            var ids = parameters.Where(filter).Select(p => p.Id).ToArray();
            // Ids are split into consecutive batches of ReadParameterMax by integer division of
            // their position; e.g. 25 ids with a maximum of 10 give batches of 10, 10 and 5.
            var idGroups = ids.Select((i, j) => new { i, j }).GroupBy(x => x.j / this.ReadParameterMax).Select(k => k.Select(x => x.i));

            bool ret = true;

            var readDone = new List<int>();

            foreach (var idArray in idGroups)
            {
                //通信が切れたら抜ける
                if (!this.IsOnline)
                {
                    // Losing the connection mid-read skips all remaining batches and reports
                    // failure.
                    ret = false;
                    break;
                }

                Parameter[] rps;
                CommandResultTypes result;
                if (!this.ReadMultiParameters(idArray.ToArray(), out rps, out result))
                {
                    // A failed batch marks the whole read as failed and refreshes the amp status,
                    // but later batches are still tried.
                    ret = false;
                    UpdateAmpStatus();
                    continue;
                }

                foreach (var id in idArray)
                {
                    // The filter is applied to the returned parameters too, so a reply entry that
                    // fails it is not copied; each id is still added to readDone, even when no
                    // value was copied for it.
                    var paramResult = rps.Where(filter)?.FirstOrDefault(p => p.Id == id);
                    var paramDisp = parameters.Where(filter)?.FirstOrDefault(p => p.Id == id);
                    if (paramDisp != null && paramResult != null)
                    {
                        paramDisp.Value = paramResult.Value;
                    }
                    readDone.Add(id);

                    // Paramterを読み込んだときのログを出力
                    P7Log.ParamChangeReadLog(paramDisp);
                }
            }

            // Only when isOverWrite is true are the read ids copied to the display list and the
            // motor marked as having completed a read.
            if (isOverWrite)
            {
                //Displayに反映
                Childs[0].CopySettingToDisplay(readDone);

                // Validationの通る値として、パラメータ値読み込み完了を設定
                Childs[0].SetReadParamCompleted();
            }

            return ret;
        }

        /// <summary>
        /// ユーザRAM Read
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool ReadParameterUser(Parameter param, out long value)
        {
            value = 0;
            
            // The last constructor argument is true when the parameter's Max fits in Int32; the
            // command also gets the parameter class and number.
            ComUserParameterReadSingle command = new ComUserParameterReadSingle(param.Assrotment, param.No, (param.Max <= Int32.MaxValue));

            if (Comm != null && Comm.SendCommand(command))
            {
                // On success the value goes into both param.Value and the out value; on failure
                // value stays 0 and param is unchanged.
                param.Value = command.Value;
                value = command.Value;
                return true;
            }
            return false;
        }

        /// <summary>
        /// システムRAM Read
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool ReadParameterSystem(Parameter param, out long value)
        {
            value = 0;

            // Same pattern as ReadParameterUser, but sent as a system parameter command.
            ComSystemParameterReadSingle command = new ComSystemParameterReadSingle(param.Assrotment, param.No, (param.Max <= Int32.MaxValue));

            if (Comm != null && Comm.SendCommand(command))
            {
                param.Value = command.Value;
                value = command.Value;
                return true;
            }
            return false;
        }

        /// <summary>
        /// ObjectDictionary Read
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool ReadParameterObject(Parameter param, out long value)
        {
            value = 0;

            // 一番後ろのもの
            if (param.Assrotment <= USERPARAMFINALNUMBER)
            {
                // Classes up to USERPARAMFINALNUMBER are read as user parameters, and higher ones
                // as system parameters.
                return ReadParameterUser(param, out value);
            }
            else
            {
                return ReadParameterSystem(param, out value);
            }
        }

        /// <summary>
        /// 汎用 Read
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool ReadParameterGeneric(Parameter param, out long value)
        {
            // Generic parameters are always read through the system parameter command.
            return ReadParameterSystem(param, out value);
        }

        /// <summary>
        /// ユーザRAM Write
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool WriteParameterUserToRAM(Parameter param, long value)
        {
            // The value is sent as given; the result is false when Comm is null or the send fails.
            ComUserParameterWriteSingle command = new ComUserParameterWriteSingle(param.Assrotment, param.No)
            {
                WriteValue = value
            };

            if (Comm != null && Comm.SendCommand(command))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// システムRAM Write
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool WriteParameterSystemToRAM(Parameter param, long value)
        {
            // Same pattern as WriteParameterUserToRAM, using the system parameter write command.
            ComSystemParameterWriteSingle command = new ComSystemParameterWriteSingle(param.Assrotment, param.No)
            {
                WriteValue = value
            };

            if (Comm != null && Comm.SendCommand(command))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// ObjectDictionary Write
        /// ObjectDictionaryの符号付きに対して、書き込みされた符号なしの値が負になるパターンを補正する
        /// ※例）I16に対してU16の0xFFFF（65535）を送信して来たら、-1としてI16を扱う
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool WriteParameterObjectToRAM(Parameter param, long value)
        {
            // Eight- and sixteen-bit types, signed or not, are narrowed to their signed form
            // before sending; e.g. 255 as U8 becomes -1 and 65535 as U16 becomes -1, while all
            // other types pass unchanged.
            long writeValue;
            switch (param.ObjectDataType)
            {
                case "I8":
                case "U8":
                    writeValue = (sbyte)value;
                    break;
                case "I16":
                case "U16":
                    writeValue = (short)value;
                    break;
                default:
                    writeValue = value;
                    break;
            }
            // 一番後ろのもの
            if (param.Assrotment <= USERPARAMFINALNUMBER)
            {
                // Routing follows the same USERPARAMFINALNUMBER split as ReadParameterObject.
                return WriteParameterUserToRAM(param, writeValue);
            }
            else
            {
                return WriteParameterSystemToRAM(param, writeValue);
            }
        }

        /// <summary>
        /// ObjectDictionary Write
        /// </summary>
        /// <param name="param">パラメータ</param>
        /// <returns></returns>
        private bool WriteParameterGenericToRAM(Model.ParameterSettings.Parameter param, long value)
        {
            // Generic parameters are always written through the system parameter command.
            return WriteParameterSystemToRAM(param, value);
        }

        /// <summary>
        /// ユーザROMに1個のデータを書き込む
        /// </summary>
        /// <returns></returns>
        private bool WriteParameterUserToROMSingle(Parameter param)
        {
            // The current param.Value is written to user EEPROM; success needs both a completed
            // send and an ErrorResultCode of 0.
            ComWirteSingleParameterEEPROM command = new ComWirteSingleParameterEEPROM(param.Assrotment, param.No, param.Value);

            if (Comm != null && Comm.SendCommand(command))
            {
                if (command.ErrorResultCode != 0)
                {
                    return false;
                }

                // 保存したパラメータをSelectedDeviceにコピー
                Parameter paramRom = Childs[0].ROMParameters.Where(x => x.Id == param.Id).FirstOrDefault();

                // After a confirmed write, the ROM copy with the same Id in Childs[0] gets the new
                // value, so ROMParameters matches the device without another read.
                if (paramRom != null)
                {
                    paramRom.Value = param.Value;
                }

                return true;
            }
            return false;
        }

        /// <summary>
        /// システムROMに1個のデータを書き込む
        /// </summary>
        /// <returns></returns>
        private bool WriteParameterSystemToROMSingle(Parameter param)
        {
            // Same as WriteParameterUserToROMSingle, but with the system EEPROM command.
            ComSystemParameterWirteEEPROM command = new ComSystemParameterWirteEEPROM(param.Assrotment, param.No, param.Value);

            if (Comm != null && Comm.SendCommand(command))
            {
                if (command.ErrorResultCode != 0)
                {
                    return false;
                }

                // 保存したパラメータをSelectedDeviceにコピー
                Parameter paramRom = Childs[0].ROMParameters.Where(x => x.Id == param.Id).FirstOrDefault();

                if (paramRom != null)
                {
                    paramRom.Value = param.Value;
                }

                return true;
            }
            return false;
        }

        /// <summary>
        /// ROMに指定したデータを保存する。
        /// </summary>
        /// <returns></returns>
        private ParameterWriteResult WriteParametersToROM(List<Parameter> parameters)
        {
            // Every parameter is written even after a failure, and failures are counted: none
            // gives Ok, some give ErrWriteEEPROM, all give ErrWriteEEPROM_All. For example, 2
            // failures out of 5 give ErrWriteEEPROM, and an empty list returns Ok.
            int myerrored = 0;

            foreach (Parameter param in parameters)
            {
                if (!this.WriteParameterToROMSingle(param))
                {
                    myerrored++;
                }
            }

            if (myerrored == 0)
            {
                return ParameterWriteResult.Ok;
            }
            else if (myerrored < parameters.Count)
            {
                return ParameterWriteResult.ErrWriteEEPROM;
            }
            else
            {
                return ParameterWriteResult.ErrWriteEEPROM_All;
            }
        }

        /// <summary>
        /// EEPROMへ汎用パラメータを書き出しを行う。
        /// </summary>
        /// <returns></returns>
        private bool WriteParameterGenericToROMAll(bool hasObjectAndGeneric)
        {
            // Saves generic parameters to EEPROM with one command; on success the object ROM
            // copies are refreshed, and the generic copies too when hasObjectAndGeneric is false.
            ComWriteGenericParameterToEeprom command = new ComWriteGenericParameterToEeprom();

            if (Comm != null && Comm.SendCommand(command))
            {
                if (command.ErrorResultCode != 0)
                {
                    return false;
                }

                // オブジェクトの値を保存する
                CopyToRomObjectParam();

                // 汎用に存在しない場合は、汎用もオブジェクトも保存する
                if (!hasObjectAndGeneric)
                {
                    CopyToRomGenericParam();
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// EEPROMへオブジェクトを書き出しを行う。
        /// </summary>
        /// <returns></returns>
        private bool WriteParameterGenericToROMAll()
        {
            // This parameterless overload sends the EtherCAT object EEPROM command and, on
            // success, refreshes the generic ROM copies.
            ComWriteEtherCatObjectToEeprom command = new ComWriteEtherCatObjectToEeprom();

            if (Comm != null && Comm.SendCommand(command))
            {
                if (command.ErrorResultCode != 0)
                {
                    return false;
                }

                // 汎用の値を保存する
                CopyToRomGenericParam();

                return true;
            }

            return false;
        }

        /// <summary>
        /// オブジェクトサーバー情報に汎用サーボ情報がある場合は
        /// 先に書き込みを行ってからオブジェクトサーバー情報の書き込みを行う
        /// </summary>
        /// <returns></returns>
        private bool WriteGenericParamsToRom()
        {
            bool ret = false;

            // SeriesInfo decides whether this amplifier has both object and generic parameters.
            bool hasObjectAndGeneric = SeriesInfo.Instance.HasObjectAndGeneric(this);

            // 先に汎用の書き込みを行う。
            if (hasObjectAndGeneric)
            {
                // The generic write runs first, and && skips the object write when it fails,
                // returning false; without both kinds, only the generic write runs, with false so
                // that it refreshes both sets of ROM copies.
                ret = WriteParameterGenericToROMAll(hasObjectAndGeneric) && WriteParameterGenericToROMAll();
            }
            else
            {
                ret = WriteParameterGenericToROMAll(false);
            }

            return ret;
        }
        #endregion
    }
}
