/*
 * Central singleton that holds the two axis communication objects, their gantry parameters, the
 * configuration lists and the object table, and runs the tool's session. Start rebuilds the object
 * dictionary, creates a test-run helper per axis and shows the start dialog. For online sessions
 * it connects both axes around a modal GantryWindow and disconnects them afterwards. The other
 * methods use an axis selector to pick the matching IComm: ReadParams stores what it reads into
 * ParamsAxis1 or ParamsAxis2, the write methods choose RAM or EEPROM, and the laser methods check
 * a drive parameter before reading. LoadLaserFile parses and validates a laser measurement text
 * file, and SaveFile and LoadFile persist a GntFile as JSON.
 */
using Gantry.Utilities;
using Gantry.View;
using Gantry.View.Dialogs;
using Gantry.ViewModel;
using Gantry.ViewModel.Dialogs;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using System;
using System.Collections.Generic;
using SolriroCommon.Utilities.Helpers;
using System.Collections.ObjectModel;
using System.Linq;

namespace Gantry.Model
{
    public class GantryManager
    {
        // For Singleton.
        public static GantryManager Instance { get; } = new GantryManager();

        // To manage axis status.
        internal enum SyncState
        {
            SyncRAM,
            SyncRAM_SyncEEP,
            NotSync,
        }


        /// <summary>
        /// 接続状態のEnum
        /// </summary>
        public enum ConnectionState
        {
            Connect,
            DisConnect,
            ReConnect,
        }

        /// <summary>
        /// Each axis has one A6Comm that is created with the manager and reused by every Start
        /// call, which connects and disconnects it; the private setter stops callers from swapping
        /// the channel.
        /// </summary>
        public IComm Axis1 { get; private set; } = new A6Comm();
        public IComm Axis2 { get; private set; } = new A6Comm();
        public List<Device> Devices { get; } = new List<Device>();
        public GantryParameters ParamsAxis1 { get; set; } = new GantryParameters();
        public GantryParameters ParamsAxis2 { get; set; } = new GantryParameters();
        public List<ParametersConfig> ParametersConfigs { get; set; } = new List<ParametersConfig>();
        public List<ObjectsConfig> ObjectsConfigs { get; set; } = new List<ObjectsConfig>();
        /// <summary>
        /// The dictionary survives across Start calls: ObjectsToDic overwrites entries that have
        /// the same key and does not clear old ones.
        /// </summary>
        public Objects Objects { get; private set; } = new Objects();
        public MinTorqueSearchItems MinTorqueSearchItems { get; set; } = new MinTorqueSearchItems();
        /// <summary>
        /// Starts as NotSync; no method in this class changes it.
        /// </summary>
        internal SyncState AmpRAMSync { get; set; } = SyncState.NotSync;

        /// <summary>
        /// The private constructor means Instance is the only GantryManager, so every caller shares
        /// the same axes, parameters and configuration lists.
        /// </summary>
        private GantryManager() { }

        /// <summary>
        /// Axis1用 TestRun
        /// </summary>
        public ITestRun TestRun1 { get; private set; }

        /// <summary>
        /// Axis2用 TestRun
        /// </summary>
        public ITestRun TestRun2 { get; private set; }

        /// <summary>
        /// PANATERM6おしゃべりGantry起動前に呼び出されるActionを設定します。
        /// </summary>
        public Func<Device, bool> PANATERM6SuspendDevice { get; set; }

        /// <summary>
        /// PANATERM6おしゃべりGantry終了後に呼び出されるActionを設定します。
        /// </summary>
        public Func<Device, bool> PANATERM6ResumeDevice { get; set; }

        /// <summary>
        /// PANATERM6おしゃべりGantry画面で、各軸情報を取得する時に、呼び出されるメソッドを設定する。
        /// </summary>
        public Func<string,int> PANATERMReadGantryInformation { get; set; }

        /// <summary>
        /// ErrorMsgの種類を返す。
        /// </summary>
        public ErrorMsgType ErrorMsgType { get; set; }
        
        /// <summary>
        /// 選択された軸情報を元に通信クラスを設定し、GantryWindowの表示を行います。　
        /// </summary>
        /// <returns></returns>
        public bool Start(Device device)
        {
            // ObjectsConfigs has to be filled before Start, because the object table is rebuilt
            // from it here, before any window opens.
            Objects.ObjectsToDic();

            // TestRun
            TestRun1 = new TestRunA6CiA(Axis1);
            // New test-run helpers are built on every Start, bound to the same Axis1 and Axis2
            // instances.
            TestRun2 = new TestRunA6CiA(Axis2);
            // The suspend/resume delegates are called only when both Model and Serial are set; the
            // delegates are optional, and their bool results are ignored.
            if (device.Model != null && device.Serial != null)
            {
                // Minas6ToolsToPANATERM6おしゃべりGantry起動前に、PANATERM6おしゃべりGantry起動時、プラグインを解除する。
                this.PANATERM6SuspendDevice?.Invoke(device);

                // Connect Dialog.
                var connectDialog = new GantryStartDialog(device);
                connectDialog.ShowDialog();
                
                // Create Communication instances.
                var vm = connectDialog.DataContext as GantryStartDialogVm;
                // A missing view model or an unconfirmed dialog cancels the start; the device is
                // resumed before returning false, so the suspend above is always paired with a
                // resume.
                if (vm is null || !vm.Ok)
                {
                    // Minas6ToolsToPANATERM6おしゃべりGantry起動前に、PANATERM6おしゃべりGantry起動時、プラグインを解除する。
                    // おしゃべりGantry終了時、PANATERM6プラグインを接続状態に戻す。接続処理がキャンセルされても関係なく。
                    this.PANATERM6ResumeDevice?.Invoke(device);
                    return false;
                }

                // PANATERM6おしゃべりGantry起動
                if (vm.ConnectType == GantryStartDialogVm.ConnectTypes.Online)
                {
                    // Connect is attempted on both axes even if the first one fails; the outcome
                    // is read back from IsConnected and stored on the dialog's axis entries, which
                    // the window receives.
                    Axis1.Connect(vm.Axis1);
                    Axis2.Connect(vm.Axis2);

                    vm.Axis1.Online = Axis1.IsConnected;
                    vm.Axis2.Online = Axis2.IsConnected;

                    // Create dialog and show it
                    if (vm.GantryFunctionSelectDialogVm.SelectedFunction == ViewModel.Dialogs.GantryFunctionSelectDialogVm.FunctionTypes.Torque)
                    {
                        // This branch and the Position branch differ only in the function type;
                        // any other SelectedFunction shows no window, and the axes are
                        // disconnected right away.
                        var gantryWindow = new GantryWindow(vm.ConnectType, GantryFunctionSelectDialogVm.FunctionTypes.Torque, vm.Axis1, vm.Axis2);
                        gantryWindow.ShowDialog();
                    }
                    else if (vm.GantryFunctionSelectDialogVm.SelectedFunction == ViewModel.Dialogs.GantryFunctionSelectDialogVm.FunctionTypes.Position)
                    {
                        var gantryWindow = new GantryWindow(vm.ConnectType, GantryFunctionSelectDialogVm.FunctionTypes.Position, vm.Axis1, vm.Axis2);
                        gantryWindow.ShowDialog();
                    }

                    // Disconnect. Do not call twice.
                    Axis1.DisConnect();
                    Axis2.DisConnect();
                }
                else
                {
                    // Create dialog and show it
                    var gantryWindow = new GantryWindow(vm.ConnectType, GantryFunctionSelectDialogVm.FunctionTypes.Torque, null, device);
                    // Offline sessions make no connection and always open in Torque mode, with
                    // null for the first axis and the device for the second.
                    gantryWindow.ShowDialog();
                }

                // Minas6Tools起動時、プラグインを接続状態に戻す。
                this.PANATERM6ResumeDevice?.Invoke(device);
            }
            else
            {
                // Connect Dialog.
                var connectDialog = new GantryStartDialog(null);
                connectDialog.ShowDialog();

                // Create Communication instances.
                var vm = connectDialog.DataContext as GantryStartDialogVm;
                if (vm is null || !vm.Ok)
                {
                    // Nothing was suspended on this path, so cancelling just returns false.
                    return false;
                }
                // Create dialog and show it
                var gantryWindow = new GantryWindow(vm.ConnectType, GantryFunctionSelectDialogVm.FunctionTypes.Torque, null, device);
                gantryWindow.ShowDialog();
            }

            // true only means the start dialog was confirmed; connection failures and the chosen
            // function do not change it.
            return true;
        }

        /// <summary>
        /// Gntファイル保存
        /// </summary>
        /// <param name="path">保存先</param>
        /// <param name="gntFile">保存情報</param>
        /// <returns>true:保存成功  false:保存失敗</returns>
        internal bool SaveFile(string path, GntFile gntFile)
        {
            // Serializes as JSON through FileHelper with version 1.0, and returns the helper's
            // result directly.
            return FileHelper.Serialize(gntFile, path, FileHelper.SerializeFormat.Json, Version.Parse("1.0"), "1.0", null);
        }

        /// <summary>
        /// Gntファイル取得
        /// </summary>
        /// <param name="path">gntファイルパス</param>
        /// <returns>gntファイル情報</returns>
        internal GntFile LoadFile(string path)
        {
           // Reads JSON with the same version 1.0 that SaveFile writes, and casts the result to
           // GntFile.
           return (GntFile)FileHelper.Deserialize<GntFile>(path, FileHelper.SerializeFormat.Json, Version.Parse("1.0"), "");
        }

        /// <summary>
        /// パラメータの読込(RAM)
        /// </summary>
        /// <param name="axisType">AxisTypes</param>
        /// <returns>読込結果</returns>
        internal bool ReadParams(GantryParameters.AxisTypes axisType)
        {
            // On a failed read the stored ParamsAxis1 or ParamsAxis2 stays unchanged. On success
            // it is replaced by a new instance, so references to the old object held elsewhere
            // keep the old values.
            GantryParameters gantryParameters;
            // Any axisType other than Axis1 is treated as Axis2.
            if (axisType == GantryParameters.AxisTypes.Axis1)
            {
                if (!Axis1.ReadGantryParameters(out gantryParameters)) { return false; }
                ParamsAxis1 = gantryParameters;
            }
            else
            {
                if (!Axis2.ReadGantryParameters(out gantryParameters)) { return false; }
                ParamsAxis2 = gantryParameters;
            }
            return true;
        }

        /// <summary>
        /// パラメータの書込(RAM or EEPROM)
        /// </summary>
        /// <param name="axisType">AxisTypes</param>
        /// <param name="type">WriteTypes</param>
        /// <returns>書込結果</returns>
        internal bool WriteParams(GantryParameters.AxisTypes axisType, GantryParameters.WriteTypes type)
        {
            // Any selector other than Axis1 goes to Axis2, and any write type other than RAM
            // writes EEPROM.
            if (axisType == GantryParameters.AxisTypes.Axis1)
            {
                if (type == GantryParameters.WriteTypes.RAM) 
                { 
                    return Axis1.WriteGantryAdjustmentDisable(); 
                }
                else 
                { 
                    return Axis1.WriteGantryParametersToEEPROM(); 
                }
            }
            else
            {
                if (type == GantryParameters.WriteTypes.RAM) 
                { 
                    return Axis2.WriteGantryParametersToRAM(ParamsAxis2); 
                }
                else 
                { 
                    return Axis2.WriteGantryParametersToEEPROM(); 
                }
            }
        }

        /// <summary>
        /// レーザー補正有Gntファイルのチェック
        /// </summary>
        /// <param name="path">gntファイルのパス</param>
        /// <param name="items">読み込んだ値</param>
        /// <returns>0：有効、-1：無効、1：カウント数が250を超える場合</returns>
        internal int LoadLaserFile(string path, out ObservableCollection<LaserInterferometerItem> items)
        {
            // Assigned first so the out parameter is always set; on an early -1 it may still hold
            // the rows read so far.
            items = new ObservableCollection<LaserInterferometerItem>();
            try
            {
                bool isOver = false;

                // Only the first field of each row is used, and it is split again on commas; empty
                // fields are dropped, so blank or comma-only lines end up with no columns.
                var valueList = FileHelper.ReadSeparatedFile(path, '\n');

                // The three flags form a fixed sequence: lines are ignored until "Header", then
                // until "FILE VERSION", then until "Body", and only rows after "Body" are data.
                bool isHeaderFound = false;
                bool isVersionFound = false;
                bool isBodyFound = false;
                // Search Header
                for (int i = 0; i < valueList.Count; i++)
                {
                    
                    var columns = new List<string>();
                    columns = new List<string>(valueList[i][0].Split(','));
                    columns.RemoveAll(string.IsNullOrEmpty);

                    // Rows with no columns, and rows whose first field starts with '#', are
                    // skipped in every phase.
                    if (columns.Count == 0 || columns[0].Substring(0, 1) == "#")
                    {
                        continue;
                    }

                    // Search Header.
                    if (isHeaderFound == false)
                    {
                        if (columns[0] == "Header")
                        {
                            isHeaderFound = true;
                        }
                    }
                    // Find File Version Number.
                    else if (isVersionFound == false)
                    {
                        if (columns[0] == "FILE VERSION")
                        {
                            // Only version 1.0.0 is accepted; a FILE VERSION line with no second
                            // field throws, and the catch turns that into -1.
                            if (columns[1] != "1.0.0")
                            {
                                return -1;
                            }
                            else
                            {
                                isVersionFound = true;
                            }
                        }
                    }
                    // Find body.
                    else if (isBodyFound == false)
                    {
                        if (columns[0] == "Body")
                        {
                            isBodyFound = true;
                        }
                    }
                    else //読み込み処理
                    {
                        // The check runs before each add, so at most 250 rows are kept. A 251st
                        // data row sets isOver and stops reading; the kept rows are still
                        // validated, and the result is 1.
                        if(items.Count() >= 250)
                        { 
                            isOver = true;
                            break;
                        }
                        // Each data row needs a number, a position and a laser value. A row with
                        // fewer than three fields throws, a non-numeric field returns -1, and
                        // fields after the third are ignored.
                        if (!Int32.TryParse(columns[0], out int no) || 
                            !decimal.TryParse(columns[1], out decimal position) ||
                            !Int32.TryParse(columns[2], out int laserval))
                        {
                            return -1;
                        }
                        var item = new LaserInterferometerItem(no, position, laserval);
                        items.Add(item);
                    }
                }

                //検出毎の位置情報が等しいかチェック
                for (int i = 0; i < items.Count(); i++)
                {
                    // Rows must be numbered 1, 2, 3 and so on in file order; for example, the
                    // numbers 1, 2, 4 fail at index 2.
                    if(items[i].No != (i + 1))
                    {
                        return -1;
                    }
                }

                // Positions must be evenly spaced: with 0, 10, 20 the step is 10, and every later
                // gap must equal it. With fewer than two data rows, items[1] throws and the catch
                // returns -1.
                decimal check = (decimal)items[1].Position - (decimal)items[0].Position;
                for (int i = 2; i < (items.Count()); i++)
                {
                    if (((decimal)items[i].Position - (decimal)items[i - 1].Position) != check)
                    {
                        return -1;
                    }
                }

                // 1 means valid but cut off at 250 rows; 0 means valid and complete.
                return isOver == true ? 1 : 0;
            }
            catch (Exception)
            {
                // Illegal data was requested.
                return -1;
            }
        }

        /// <summary>
        /// レーザー補正パラメータの読込(RAM)
        /// </summary>
        /// <param name="axisNo">軸番号</param>
        /// <param name="gantryParameters">gantryパラメータ</param>
        /// <param name="isEnabledCorrection">補正有効であればtrue</param>
        /// <returns>読込結果</returns>
        internal bool ReadLaserParams(int axisNo, out GantryParameters gantryParameters, out bool isEnabledCorrection)
        {
            // axisNo 0 selects Axis1 and any other number selects Axis2; both branches follow the
            // same steps.
            if (axisNo == 0)
            {
                // 0x5:106 bit5:レーザー補正有効ビット
                if (!Axis1.GetParameter(5, 106, out var param106))
                {
                    // If parameter 5:106 cannot be read, the method returns false with default
                    // parameters and correction reported as off.
                    gantryParameters = new GantryParameters();
                    isEnabledCorrection = false;
                    return false;
                }

                // レーザー補正有効ビットが無効の場合
                if ((param106 & 0x30) == 0x0)
                {
                    // When neither bit in mask 0x30 is set, this counts as a successful read: true
                    // is returned with default parameters.
                    gantryParameters = new GantryParameters();
                    isEnabledCorrection = false;
                    return true;
                }

                // レーザー補正パラメータの読込
                if (!Axis1.ReadGantryParameters(out gantryParameters))
                {
                    // レーザー補正が有効で、RaM値が取得失敗の場合
                    isEnabledCorrection = true;
                    // The result is false here while isEnabledCorrection is true, so callers must
                    // check the return value before using gantryParameters, which holds whatever
                    // ReadGantryParameters produced.
                    return false;
                }
            }
            else
            {
                // 0x5:106 bit5:レーザー補正有効ビット
                if (!Axis2.GetParameter(5, 106, out var param106))
                {
                    gantryParameters = new GantryParameters();
                    isEnabledCorrection = false;
                    return false;
                }

                // レーザー補正有効ビットが無効の場合
                if ((param106 & 0x30) == 0x0)
                {
                    gantryParameters = new GantryParameters();
                    isEnabledCorrection = false;
                    return true;
                }

                // レーザー補正パラメータの読込
                if (!Axis2.ReadGantryParameters(out gantryParameters))
                {
                    // レーザー補正が有効で、RaM値が取得失敗の場合
                    isEnabledCorrection = true;
                    return false;
                }
            }

            // Reached only when an enable bit is set and the RAM read succeeded.
            isEnabledCorrection = true;
            return true;
        }

        /// <summary>
        /// レーザー補正パラメータの書込(RAM or EEPROM)
        /// </summary>
        /// <param name="axisNo">軸番号</param>
        /// <param name="gantryParameters">gantryパラメータ</param>
        /// <param name="type">WriteTypes</param>
        /// <returns>書込結果</returns>
        internal bool WriteLaserParams(int axisNo, GantryParameters gantryParameters, GantryParameters.WriteTypes type)
        {
            // axisNo 0 writes Axis1 and any other number writes Axis2; only the RAM path uses
            // gantryParameters, and the EEPROM path calls a method that takes no argument.
            if (axisNo == 0)
            {
                if (type == GantryParameters.WriteTypes.RAM)
                {
                    return Axis1.WriteGantryParametersToRAM(gantryParameters);
                }
                else
                {
                    return Axis1.WriteLaserGantryParametersToEEPROM();
                }
            }
            else
            {
                if (type == GantryParameters.WriteTypes.RAM)
                {
                    return Axis2.WriteGantryParametersToRAM(gantryParameters);
                }
                else
                {
                    return Axis2.WriteLaserGantryParametersToEEPROM();
                }
            }
        }

    }
}
