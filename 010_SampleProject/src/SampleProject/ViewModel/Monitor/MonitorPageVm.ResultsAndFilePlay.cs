/*
 * Turns sampled servo-amplifier state into chart points for monitor items, and runs saving,
 * loading and timed replay of monitor files. Live or offline samples pass through the SetResult
 * methods. Those methods look up a raw value per item, add it to CommandValues, and add a
 * display-scaled copy to DisplayValues, either at the end or at the front. Saving and loading go
 * through MonFileIO. A loaded file replaces ReplayDummyDeviceList, and replay then moves
 * FileCurrentPos one sample per tick of a System.Timers.Timer. The replay commands and the timer
 * callback share FilePlayStatus, playSpeed and the timer itself, and they change them only under
 * lockFilePlayTimer.
 */
using SolveRex;
using Microsoft.Win32;
using OxyPlot;
using CyleVik;
using CyleVik.Models;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.View.Pages;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using SampleProject.Model.Logs;

namespace SampleProject.ViewModel.Monitor
{
    public partial class MonitorPageVm : PageVmBase, IDisposable
    {
        /// <summary>
        /// Adds one sample at the given time to every item. With isInsertFront each point goes to
        /// index 0 instead of the end, so callers can build history in either direction. The raw
        /// value comes from GetValueFromState through the item's Command2FVarNo. The display value
        /// is then chosen from the item type.
        /// </summary>
        private void SetResultFromAmpState(int time, ObservableCollection<MonitorItem> itemList, AmpState state, bool isInsertFront = false)
        {
            foreach (var item in itemList)
            {
                int value;
                bool isEnableValue;

                // Example: Command2FVarNo 17 reads state.RealSpeed. Number 30 has no case, so
                // isEnableValue comes back false and value is 0.
                value = GetValueFromState(state, item.Command2FVarNo, out isEnableValue);

                if (isEnableValue)
                {
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, value));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, value));
                    }
                }
                else
                {
                    // The amp state has no field for this item, so the curve carries its last
                    // known Y forward to keep the time axis continuous. An empty curve starts at
                    // 0. The local value is updated as well, because the display step below uses
                    // it.
                    if (item.CommandValues.Count > 0)
                    {
                        value = (int)item.CommandValues.Last().Y;
                        if (isInsertFront)
                        {
                            // This copies the Y of the collection's last point, even when the new
                            // point goes to the front.
                            item.CommandValues.Insert(0, new DataPoint(time, item.CommandValues.Last().Y));
                        }
                        else
                        {
                            item.CommandValues.Add(new DataPoint(time, item.CommandValues.Last().Y));
                        }
                    }
                    else
                    {
                        value = 0;
                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new DataPoint(time, 0));
                        }
                        else
                        {
                            item.CommandValues.Add(new DataPoint(time, 0));
                        }
                    }
                }

                // Internal items with variable number 0 (control mode) or with the warning
                // variable number keep the raw value unscaled, because their display values are
                // codes rather than measurements.
                if ((item.Type == MonitorItemType.Internal && item.Command2FVarNo == 0) || (item.Type == MonitorItemType.Internal && item.Command2FVarNo == this.WarningCommand2FVarNo))
                {
                    if (isInsertFront)
                    {
                        item.DisplayValues.Insert(0, new DataPoint(time, value));
                    }
                    else
                    {
                        item.DisplayValues.Add(new DataPoint(time, value));
                    }
                }
                else
                {
                    var pulseValue = 0.0;
                    // PulseSum items take their offset state from the selected amp's OffsetValues,
                    // keyed by item Id. Their display point here stays at 0.0, because pulseValue
                    // is set only in the other branch.
                    if (item.Type == MonitorItemType.PulseSum)
                    {
                        if (SelectedAmp != null)
                        {
                            if (SelectedAmp.MonitorMeasuredData.OffsetValues.ContainsKey(item.Id))
                            {
                                item.IsPulseOffsetMode = true;
                                item.OffsetValue = SelectedAmp.MonitorMeasuredData.OffsetValues[item.Id];
                            }
                            else
                            {
                                item.IsPulseOffsetMode = false;
                                item.OffsetValue = 0;
                            }
                        }
                    }
                    else
                    {
                        // GetDisplayValue must return text that double.Parse can read in the
                        // current culture. If it does not, Parse throws and the whole loop stops
                        // partway, with some items already updated.
                        pulseValue = double.Parse(item.GetDisplayValue(value));
                    }

                    if (isInsertFront)
                    {
                        item.DisplayValues.Insert(0, new DataPoint(time, pulseValue));
                    }
                    else
                    {
                        item.DisplayValues.Add(new DataPoint(time, pulseValue));
                    }
                }
            }
        }

        /// <summary>
        /// Maps a Command2FVarNo to one AmpState field. Numbers 0–22 and 42–45 are mapped, and
        /// every other number sets isEnableValue to false. The returned 0 is meaningless in that
        /// case, so callers must check the flag before using the value.
        /// </summary>
        private int GetValueFromState(AmpState state, int command2FVarNo, out bool isEnableValue)
        {
            var value = 0;
            isEnableValue = true;

            switch (command2FVarNo)
            {
                case 0:
                    value = state.ControlMode;
                    break;
                case 1:
                    value = state.Pin14Voltage;
                    break;
                case 2:
                    value = state.Pin16Voltage;
                    break;
                case 3:
                    value = state.Pin18Voltage;
                    break;
                case 4:
                    value = state.PowerSupplyVoltage;
                    break;
                case 5:
                    value = state.Temperature;
                    break;
                case 6:
                    value = state.CommandPulseSum;
                    break;
                case 7:
                    value = state.EncoderFeedbackPulseSum;
                    break;
                case 8:
                    value = state.EncoderDeviation;
                    break;
                case 9:
                    value = state.EncoderSingleTurn;
                    break;
                case 10:
                    value = state.EncoderMultiTurn;
                    break;
                case 11:
                    value = state.EncoderStatus;
                    break;
                case 12:
                    value = state.ExternalScaleFeedbackPulseSum;
                    break;
                case 13:
                    value = state.ExternalScaleDeviation;
                    break;
                case 14:
                    value = state.ExternalScaleAbsolutePosition;
                    break;
                case 15:
                    value = state.ExternalScaleStatus;
                    break;
                case 16:
                    value = state.PositionDeviation;
                    break;
                case 17:
                    value = state.RealSpeed;
                    break;
                case 18:
                    value = state.Torque;
                    break;
                case 19:
                    value = state.LoadRate;
                    break;
                case 20:
                    value = state.RegenerationLoadRate;
                    break;
                case 21:
                    value = state.AlarmNo;
                    break;
                case 22:
                    value = state.ErrorStatusNo;
                    break;
                case 42:
                    value = state.AmpDeratingMonitor;
                    break;
                case 43:
                    value = state.PressureDirection;
                    break;
                case 44:
                    value = state.PressureActual;
                    break;
                case 45:
                    value = state.PressureDeviation;
                    break;
                default:
                    isEnableValue = false;
                    break;
            }

            return value;
        }

        /// <summary>
        /// Does the same as SetResultFromAmpState, but for signal-bit items whose values come from
        /// ExtendLogicalSignals. CurrentControlMode is set on every item that is processed,
        /// whichever fill branch it takes. The display value is always parsed through
        /// GetDisplayValue.
        /// </summary>
        private void SetResultFromExtendedSignalState(int time, ObservableCollection<MonitorItem> itemList, ExtendLogicalSignals state, ControlModeTypes controlMode, bool isInsertFront = false)
        {
            foreach (var item in itemList)
            {
                // X3 physical signal items have no source in ExtendLogicalSignals, so they get no
                // point at all and their curves do not grow on this path.
                if (item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    continue;
                }

                int value;
                bool isEnableValue;

                value = GetValueFromExtendedSignalState(item, state, out isEnableValue);

                if (isEnableValue)
                {
                    item.CurrentControlMode = controlMode;

                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new DataPoint(time, value));
                    }
                    else
                    {
                        item.CommandValues.Add(new DataPoint(time, value));
                    }
                }
                else
                {
                    // The state does not cover this item type, so the curve repeats its last Y, or
                    // starts at 0 when empty, to stay aligned in time with the other items.
                    if (item.CommandValues.Count > 0)
                    {
                        value = (int)item.CommandValues.Last().Y;
                        item.CurrentControlMode = controlMode;

                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new DataPoint(time, item.CommandValues.Last().Y));
                        }
                        else
                        {
                            item.CommandValues.Add(new DataPoint(time, item.CommandValues.Last().Y));
                        }
                    }
                    else
                    {
                        value = 0;
                        item.CurrentControlMode = controlMode;

                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new DataPoint(time, 0));
                        }
                        else
                        {
                            item.CommandValues.Add(new DataPoint(time, 0));
                        }
                    }
                }

                if (isInsertFront)
                {
                    item.DisplayValues.Insert(0, new DataPoint(time, double.Parse(item.GetDisplayValue(value))));
                }
                else
                {
                    item.DisplayValues.Add(new DataPoint(time, double.Parse(item.GetDisplayValue(value))));
                }
            }
        }

        /// <summary>
        /// Reads one bit from the matching signal array and returns it as 1 or 0. The item type
        /// decides the array, and the bit-number fields decide the index. Any type not handled here
        /// returns 0 with isEnableValue false.
        /// </summary>
        private int GetValueFromExtendedSignalState(MonitorItem item, ExtendLogicalSignals state, out bool isEnableValue)
        {
            var value = 0;
            isEnableValue = true;

            switch (item.Type)
            {
                case MonitorItemType.PhysicalInputSignalX4:
                    // Physical bit numbers run 0–63, and both halves map onto the same 32-entry
                    // index range. Example: bit 35 reads index 3.
                    if (item.Command33PhysicalSignalBit < 32)
                    {
                        value = state.PhysicalInputSignal[item.Command33PhysicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        value = state.PhysicalInputSignal[item.Command33PhysicalSignalBit - 32] ? 1 : 0;
                    }
                    break;
                case MonitorItemType.PhysicalOutputSignalX4:
                    if (item.Command33PhysicalSignalBit < 32)
                    {
                        value = state.PhysicalOutputSignal[item.Command33PhysicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        value = state.PhysicalOutputSignal[item.Command33PhysicalSignalBit - 32] ? 1 : 0;
                    }
                    break;
                case MonitorItemType.LogicalInputSignal:
                    // A Command2FLogicalSignalBit of -1 means the signal is absent from the 2F
                    // layout, so the extended array is read with Command33LogicalSignalBit
                    // instead.
                    if (item.Command2FLogicalSignalBit > -1)
                    {
                        value = state.LogicalInputSignal[item.Command2FLogicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        value = state.ExtendedLogicalInputSignal[item.Command33LogicalSignalBit] ? 1 : 0;
                    }
                    break;
                case MonitorItemType.LogicalOutputSignal:
                    if (item.Command2FLogicalSignalBit > -1)
                    {
                        // An output-type item flagged IsInput is read from the input array at its
                        // 2F bit unchanged.
                        if (item.IsInput)
                        {
                            value = state.LogicalInputSignal[item.Command2FLogicalSignalBit] ? 1 : 0;
                        }
                        else
                        {
                            // Output bits in the 2F numbering start at 32, so 32 is subtracted.
                            // Example: bit 40 reads LogicalOutputSignal[8]. This branch expects
                            // the bit to be at least 32, because a smaller one gives a negative
                            // index.
                            value = state.LogicalOutputSignal[item.Command2FLogicalSignalBit - 32] ? 1 : 0;
                        }
                    }
                    else
                    {
                        value = state.ExtendedLogicalOutputSignal[item.Command33LogicalSignalBit] ? 1 : 0;
                    }
                    break;
                default:
                    isEnableValue = false;
                    break;
            }


            return value;
        }

        /// <summary>
        /// Adds a point at the end for each item without reading any device. Each curve repeats its
        /// last command value, or 0 if it is empty, so offline time keeps moving. The display
        /// follows the same raw-or-scaled rule as the live path, but PulseSum items are also scaled
        /// here.
        /// </summary>
        private void SetResultForOffline(int time, IEnumerable<MonitorItem> itemList)
        {
            foreach (var item in itemList)
            {
                var value = item.CommandValues.Count > 0 ? (int)item.CommandValues.Last().Y : 0;

                item.CommandValues.Add(new DataPoint(time, value));

                if ((item.Type == MonitorItemType.Internal && item.Command2FVarNo == 0) || (item.Type == MonitorItemType.Internal && item.Command2FVarNo == this.WarningCommand2FVarNo))
                {
                    item.DisplayValues.Add(new DataPoint(time, value));
                }
                else
                {
                    item.DisplayValues.Add(new DataPoint(time, double.Parse(item.GetDisplayValue(value))));
                }
            }
        }

        /// <summary>
        /// Keeps a device's pulse offsets in step with the page's offset mode. When the mode is on
        /// and nothing is captured yet, it stores the current value of each pulse item as a
        /// baseline. When the mode is off, it discards the stored offsets. Otherwise the existing
        /// baseline is left alone, so it is captured only once per mode-on period.
        /// </summary>
        private void SetPulseOffset(ServoAmp dev, int time, AmpState state)
        {
            var prevPulseOffsetMode = this.IsPulseOffsetMode;

            if (dev.MonitorMeasuredData.OffsetValues.Count == 0 && prevPulseOffsetMode)
            {
                foreach (var item in dev.MonitorItemPulse)
                {
                    bool isEnableValue;
                    // Dictionary.Add throws on a duplicate key, so the Ids in MonitorItemPulse
                    // must be unique. A pulse item with an unmapped variable number stores 0 as
                    // its offset.
                    dev.MonitorMeasuredData.OffsetValues.Add(item.Id, GetValueFromState(state, item.Command2FVarNo, out isEnableValue));
                }
            }
            else if (dev.MonitorMeasuredData.OffsetValues.Count > 0 && !prevPulseOffsetMode)
            {
                dev.MonitorMeasuredData.OffsetValues.Clear();
            }
        }

        /// <summary>
        /// Saves in two background phases behind a splash screen. First it re-reads parameters from
        /// every device marked as a measuring target, then it writes the mon7 file for the selected
        /// amp. A failed parameter read does not stop the write. It only adds the device name to
        /// the dialog shown in finally.
        /// </summary>
        private async void ExecuteSaveFileCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "モニタページ:ファイル保存開始", 1);
            // The default file name is built from the measurement timestamp, so each recording
            // suggests its own name.
            var fileName = this.GetSaveFilePath(string.Empty, this.measurementDate.ToString("MMddyyyy HHmmss"), Properties.Resources.FileFilter_mon7_csv);
            if (string.IsNullOrEmpty(fileName))
            {
                P7Log.Print(P7LogTypes.Abnormal, "モニタページ:ファイル保存終了(ファイル名未指定・キャンセル)", 1);
                return;
            }

            var ngAmpNames = new List<string>();
            var readResult = false;
            Exception writeException = null;
            try
            {
                this.ShowSplash(Resources.MsgParameterLoading, null);
                // ngAmpNames is filled inside the task, and it is read only after the await
                // returns, so the UI thread never touches it while the task is running.
                readResult = await Task<bool>.Run(() =>
                 {
                     var isNg = false;
                     foreach (ServoAmp amp in PanatermManager.Instance.EditDevices)
                     {
                         if (amp.IsMeasuringTarget &&
                             !amp.ReadParameters(true))
                         {
                             ngAmpNames.Add(amp.DisplayName);
                             isNg = true;
                         }
                     }
                     return !isNg;
                 });
                this.CloseSplash();

                this.ShowSplash(Resources.MsgSavingToFile, null);
                await Task.Run(() =>
                  {
                      // A fast write is padded so the splash screen stays up for at least 500 ms.
                      // Example: a 120 ms write sleeps another 380 ms. A write that takes 500 ms
                      // or longer is not padded.
                      var t0 = DateTime.Now;
                      // The writer reports failure through writeException instead of throwing. The
                      // finally block treats that the same way as an exception caught here.
                      MonFileIO.SaveMonitorFileForMon7(fileName, this.selectedAmp, this.measurementDate, out writeException);
                      if (writeException == null)
                      {
                          var t1 = DateTime.Now - t0;
                          if (t1.TotalMilliseconds < 500)
                          {
                              Thread.Sleep(500 - (int)t1.TotalMilliseconds);
                          }
                      }
                  });
                this.CloseSplash();
            }
            catch (Exception screenException)
            {
                P7Log.Print(P7LogTypes.Exception, screenException, 1);
                writeException = screenException;
            }
            finally
            {
                // NeedsSaveConfirm is cleared only when no write error was recorded, so any
                // failure keeps the unsaved-data prompt active.
                if (writeException == null)
                {
                    // 保存したのでフラグを折る。
                    this.NeedsSaveConfirm = false;
                    P7Log.Print(P7LogTypes.Normal, "モニタページ:ファイル保存終了", 1);
                }
                else
                {
                    this.ShowWriteFileErrorMessage(writeException, fileName);
                    P7Log.Print(P7LogTypes.Abnormal, "モニタページ:ファイル保存失敗", 1);
                }

                // readResult starts as false, so this dialog also appears when an exception occurs
                // before the read task returns. In that case the name list may be empty.
                if (!readResult)
                {
                    var message = new StringBuilder();
                    var ampNamesCount = 0;
                    // The dialog lists only the first two failing devices and summarises the rest
                    // as a count. Example: five failures give two named lines plus a count of 3.
                    foreach (var item in ngAmpNames.Select((value, index) => new { value, index }))
                    {
                        if (item.index < 2)
                        {
                            message.AppendLine(Resources.Dot + item.value);
                        }
                        else
                        {
                            ampNamesCount++;
                        }
                    }
                    if (ampNamesCount > 0)
                    {
                        message.AppendLine(string.Format(Resources.MsgErrOtherAmpCount, ampNamesCount));
                    }
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.OK,
                        string.Format(Resources.MsgErrorReadParameters, message),
                        Application.Current.MainWindow
                        );
                }
            }
        }

        /// <summary>
        /// Loads a monitor file picked by the user into new replay devices. On success it swaps
        /// them in for the previous set, rebuilds the grid and graph settings, and puts replay in
        /// the Ready state at sample 0. On failure, or on an exception, it deletes the temp files
        /// of the partly loaded devices and shows a message that matches the result.
        /// </summary>
        private void ExecuteLoadFileCommand()
        {
            var ofd = new OpenFileDialog()
            {
                Filter = Resources.FileFilter_mon7
            };

            if (ofd.ShowDialog() == false)
            {
                return;
            }

            var mainWindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);

            var errorInfo = FileLoadResult.Success;
            var loadFileDevList = new List<ServoAmp>();
            var fileRecordDate = DateTime.Now; //< ファイル波形に含まれる記録日時

            try
            {
                // The extension is lower-cased before comparison, so a name ending ".MON5" also
                // uses the mon5 reader. Any extension other than the mon5 one goes to the mon7
                // reader.
                if (Path.GetExtension(ofd.FileName).ToLower() == MoniterFileExtensionMon5)
                {
                    errorInfo = MonFileIO.LoadMonitorFileForMon5(ofd.FileName, loadFileDevList, ref fileRecordDate, this.SelectedAmp, this.SelectedSignalLabelType.Type, this.SelectedMonitorDisplayType);
                }
                else
                {
                    errorInfo = MonFileIO.LoadMonitorFileForMon7(ofd.FileName, ref loadFileDevList, ref fileRecordDate, this.SelectedSignalLabelType.Type, this.SelectedMonitorDisplayType);
                }

                if (errorInfo == FileLoadResult.Success)
                {
                    // A file can parse successfully and still hold no samples. At least one device
                    // must have real amp state data before the current replay set is replaced.
                    if (loadFileDevList.FirstOrDefault(x => x.MonitorMeasuredData.RealAmpStateDataCount > 0) == null)
                    {
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorCannotReadMonitorData, mainWindow);
                        return;
                    }

                    this.selectedFilePath = ofd.FileName;
                    // The temp files of the previous replay devices are deleted before the list is
                    // cleared, because once they leave the list no other reference to them remains
                    // here.
                    foreach (var prevDev in this.ReplayDummyDeviceList)
                    {
                        MonFileIO.DeleteTempFile(prevDev);
                    }
                    this.ReplayDummyDeviceList.Clear();

                    foreach (var loadDev in loadFileDevList)
                    {
                        this.ReplayDummyDeviceList.Add(loadDev);
                    }

                    this.fileDeviceVisibleInfos.Clear();

                    foreach (var dev in this.ReplayDummyDeviceList)
                    {
                        // The visibility infos are rebuilt one per replay device and hooked to the
                        // column-visibility handler. Property notifications follow so that
                        // bindings see the new lists.
                        var info = new DeviceVisibleInfo(dev);
                        info.ChangeDataGridColumnsVisibilityAction += this.ChangeDataGridColumnsVisibilityAction;
                        this.fileDeviceVisibleInfos.Add(info);
                    }
                    this.OnPropertyChanged(() => this.MultiDeviceVisibleInfos);
                    this.OnPropertyChanged(() => this.ReplayDummyDeviceList);

                    this.FilePlayStatus = FilePlayStatus.Ready;

                    if (this.ReplayDummyDeviceList.Count > 0)
                    {
                        FileMonitorInterval = this.ReplayDummyDeviceList[0].MonitorMeasuredData.SamplingCycle;
                        // FileSampleMax is the last valid index, not a count. Example: 1000
                        // samples give positions 0–999. The interval and sample range are taken
                        // from the first device only.
                        FileSampleMax = this.ReplayDummyDeviceList[0].MonitorMeasuredData.RealAmpStateDataCount - 1;
                        this.SelectedReplayAmp = this.ReplayDummyDeviceList[0];
                    }
                    this.OnPropertyChanged(() => this.FilePlayStatusText);

                    if (this.IsPulseOffsetMode)
                    {
                        foreach (var dev in this.ReplayDummyDeviceList)
                        {
                            foreach (var item in dev.MonitorItemPulse)
                            {
                                item.IsPulseOffsetMode = this.IsPulseOffsetMode;
                            }
                        }
                        // The replay offset is set up at position 0. The call uses the position +
                        // 1 convention, the same one used by pause and the polling timer.
                        UpdatePulseOffsetForReplayFile(1, this.IsPulseOffsetMode);
                    }

                    FileCurrentPos = 0;

                    // The internal item with the most scaling decimal places, across every loaded
                    // device, decides the graph's number format. The query returns null when no
                    // internal items exist.
                    var longestScalingDigitMonitorItem = loadFileDevList.SelectMany(dev => dev.MonitorItemInternal).OrderByDescending(item => item.ScalingDecimalPlaces).FirstOrDefault();
                    SetMonitorGraphStringFormat(longestScalingDigitMonitorItem);
                    this.InitMultiGridView();

                    this.fileRecordDate = fileRecordDate;
                    this.OnPropertyChanged(() => this.FilePlayingDate);
                }
                else
                {
                    foreach (var dev in loadFileDevList)
                    {
                        MonFileIO.DeleteTempFile(dev);
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                P7Log.Print(P7LogTypes.Exception, $"アクセス権限エラー StackTrace:{ex.StackTrace}\nMessage:{ex.Message}", 1);
                foreach (var dev in loadFileDevList)
                {
                    MonFileIO.DeleteTempFile(dev);
                }
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorCannotReadFileForAcessDeniedError, mainWindow);
                return;
            }

            catch (Exception stex)
            {
                P7Log.Print(P7LogTypes.Exception, $"ダイアログ:ファイル読込失敗\n:{stex.StackTrace}\nMessage:{stex.Message}", 1);
                foreach (var dev in loadFileDevList)
                {
                    MonFileIO.DeleteTempFile(dev);
                }
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorCannotRead, mainWindow);
                return;
            }

            // Result codes not handled here produce no message. Success and empty-data cases have
            // already been dealt with above.
            if (errorInfo == FileLoadResult.NonProductNoError || errorInfo == FileLoadResult.NotSupportExtension)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorCannotReadFileForProductNoError, mainWindow);
            }
            else if (errorInfo == FileLoadResult.AnotherError)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorWrongFileFormat, mainWindow);
            }
            else if (errorInfo == FileLoadResult.DataBlankError)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorCannotRead, mainWindow);
            }
        }

        /// <summary>
        /// Starts normal-speed replay from the seek position. The status is set to Play under the
        /// lock, so that the timer callback, which runs on a thread-pool thread, sees it before the
        /// timer starts.
        /// </summary>
        private void ExecuteStartFilePlayCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "ファイル再生開始 開始", 1);

            this.playSpeed = 1;
            lock (this.lockFilePlayTimer)
            {
                this.FilePlayStatus = FilePlayStatus.Play;
            }

            // The timer is created lazily and its Elapsed handler is attached only at creation.
            // Later starts reuse the timer without adding a second subscription.
            if (this.filePlayTimer == null)
            {
                this.filePlayTimer = new System.Timers.Timer();
                this.filePlayTimer.Elapsed += this.FilePlayPolling;
            }

            int seekPos = (int)this.SeekPosition;

            foreach (var dev in this.ReplayDummyDeviceList)
            {
                // Each of the seven item groups of every replay device is reset relative to the
                // seek position before ticking begins.
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemInternal, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemPulse, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemEncorderInfo, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemAnalogInput, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemPhysicStatus, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemLogicInStatus, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
                SetStartDataToGridAndRemoveFutureGraphData(dev.MonitorItemLogicOutStatus, seekPos, this.FileMonitorInterval, this.FilePlayStatus);
            }
            foreach (var dev in this.ReplayDummyDeviceList)
            {
                // The stored offsets are cleared, so offset handling on the devices starts over
                // during this replay.
                dev.MonitorMeasuredData.OffsetValues.Clear();
            }

            // At normal speed the timer fires once per sampling cycle, so each tick moves exactly
            // one sample, as FilePlayPolling does.
            this.filePlayTimer.Interval = this.FileMonitorInterval;
            this.filePlayTimer.Start();

            // Passes the fileCurrentPos field back through the FileCurrentPos property setter.
            FileCurrentPos = fileCurrentPos;

            P7Log.Print(P7LogTypes.Normal, "ファイル再生開始 終了", 1);
        }

        private void ExecuteStopFilePlayCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "ファイル再生停止 開始", 1);

            lock (this.lockFilePlayTimer)
            {
                this.FilePlayStatus = FilePlayStatus.Ready;
                // The null-conditional covers Stop being used before any replay has created the
                // timer. Position 0 is set inside the lock, so a tick in progress cannot overwrite
                // it afterwards.
                this.filePlayTimer?.Stop();
                FileCurrentPos = 0;
            }

            this.OnPropertyChanged(() => this.FilePlayingDate);

            P7Log.Print(P7LogTypes.Normal, "ファイル再生停止 終了", 1);
        }

        /// <summary>
        /// Freezes replay at the current sample. It relies on the timer already existing, because
        /// it calls Stop without a null check. This method does not set playStatusBeforePause.
        /// </summary>
        private void ExecutePauseFilePlayCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "ファイル再生一時停止 開始", 1);

            this.playSpeed = 1;
            lock (this.lockFilePlayTimer)
            {
                this.FilePlayStatus = FilePlayStatus.Pause;
                this.filePlayTimer.Stop();
                UpdatePulseOffsetForReplayFile(FileCurrentPos + 1, this.IsPulseOffsetMode);
                // Assigning FileCurrentPos to itself runs its setter again with the current
                // position after the offset update.
                FileCurrentPos = FileCurrentPos;
            }

            P7Log.Print(P7LogTypes.Normal, "ファイル再生一時停止 終了", 1);
        }

        /// <summary>
        /// Steps replay backwards. Each press while already rewinding doubles playSpeed (2, 4, 8…),
        /// and a press from any other state restarts it at 2. The timer interval is the sampling
        /// cycle divided by the speed, with a floor of 1, so each tick still moves one sample but
        /// ticks come faster. Like Pause, it expects the timer to exist already.
        /// </summary>
        private void ExecuteRewindFileCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "ファイル再生一時巻き戻し 開始", 1);

            lock (this.lockFilePlayTimer)
            {
                this.filePlayTimer.Stop();
                if (this.FilePlayStatus == FilePlayStatus.Rewind)
                {
                    this.playSpeed *= 2;
                }
                else if (this.FilePlayStatus == FilePlayStatus.Pause &&
                         this.playStatusBeforePause == FilePlayStatus.Rewind)
                {
                    this.playSpeed = 2;
                }
                else if (this.FilePlayStatus == FilePlayStatus.Pause)
                {
                    this.playSpeed = 2;
                }
                else
                {
                    this.playSpeed = 2;
                }

                this.FilePlayStatus = FilePlayStatus.Rewind;
                // Example: with a 10 ms cycle, speed 2 ticks every 5 ms. Once the speed exceeds
                // the cycle, Math.Max keeps the interval at 1.
                this.filePlayTimer.Interval = Math.Max(1, this.FileMonitorInterval / this.playSpeed);
                this.filePlayTimer.Start();
            }

            P7Log.Print(P7LogTypes.Normal, "ファイル再生一時巻き戻し 終了", 1);
        }

        /// <summary>
        /// Steps replay forwards faster, with the same doubling rule and interval formula as rewind
        /// but in the opposite direction.
        /// </summary>
        private void ExecuteFastFowardFileCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "ファイル再生一時早送り 開始", 1);

            lock (this.lockFilePlayTimer)
            {
                this.filePlayTimer.Stop();
                if (this.FilePlayStatus == FilePlayStatus.FastFoward)
                {
                    this.playSpeed *= 2;
                }
                else if (this.FilePlayStatus == FilePlayStatus.Pause &&
                        this.playStatusBeforePause == FilePlayStatus.FastFoward)
                {
                    this.playSpeed = 2;
                }
                else if (this.FilePlayStatus == FilePlayStatus.Pause)
                {
                    this.playSpeed = 2;
                }
                else
                {
                    this.playSpeed = 2;
                }
                this.FilePlayStatus = FilePlayStatus.FastFoward;
                this.filePlayTimer.Interval = Math.Max(1, this.FileMonitorInterval / this.playSpeed);
                this.filePlayTimer.Start();
            }

            P7Log.Print(P7LogTypes.Normal, "ファイル再生一時早送り 終了", 1);
        }

        /// <summary>
        /// Runs on each timer tick and moves replay by one sample, backwards when rewinding and
        /// forwards when playing or fast-forwarding. The body runs under the same lock as the
        /// commands, so a command cannot change the status or the timer halfway through a tick.
        /// </summary>
        private void FilePlayPolling(object sender, System.Timers.ElapsedEventArgs e)
        {
            lock (this.lockFilePlayTimer)
            {
                // An Elapsed event already queued can still arrive after Stop, so ticks in an idle
                // state do nothing.
                if (this.FilePlayStatus == FilePlayStatus.Ready ||
                    this.FilePlayStatus == FilePlayStatus.Stop ||
                    this.FilePlayStatus == FilePlayStatus.Pause)
                {
                    return;
                }

                int fileCurrentPosNext = FileCurrentPos;

                if (this.FilePlayStatus == FilePlayStatus.Rewind)
                {
                    fileCurrentPosNext--;
                    // Rewind ends at sample 0. The timer stops there and the state becomes Pause
                    // rather than Ready, so playback can resume from that point.
                    if (fileCurrentPosNext <= 0)
                    {
                        this.filePlayTimer.Stop();
                        fileCurrentPosNext = 0;
                        this.FilePlayStatus = FilePlayStatus.Pause;
                    }
                }
                else
                {
                    fileCurrentPosNext++;
                    // Forward replay ends at the last sample. Example: with FileSampleMax 999, the
                    // tick from 998 lands on 999, stops the timer and pauses.
                    if (fileCurrentPosNext >= this.FileSampleMax)
                    {
                        this.filePlayTimer.Stop();
                        fileCurrentPosNext = this.FileSampleMax;
                        this.FilePlayStatus = FilePlayStatus.Pause;
                    }
                }

                // The offset is updated before the position moves, using position + 1. Example:
                // moving to 0 passes 1.
                UpdatePulseOffsetForReplayFile(fileCurrentPosNext + 1,this.IsPulseOffsetMode);
                FileCurrentPos = fileCurrentPosNext;
            }

        }
    }
}
