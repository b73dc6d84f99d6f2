/*
 * Runs the A7 standard tuning through a single shared instance. Start claims the tuning flag and
 * runs Run on a thread-pool task. Run begins at Step2, creates that step's task and calls its
 * PreProcess once. It then calls Process repeatedly, sleeping 100 ms whenever Process returns the
 * same step, and moves on to whatever other step Process returns. Complete, Error, Stop, a failed
 * PreProcess or a stop request ends the loop, and the finally block reports the end through
 * StopTuning and the events. The remaining members back up, restore and report parameters, and
 * save or load results as indented JSON .omt7 files.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Newtonsoft.Json;
using SampleProject.Model.Device;
using SampleProject.Model.Entity;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.FrequencyCharacteristic;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// A7標準調整を進めるモデル。ステップ2～6の処理（TaskStep*）を順に実行し、各処理が返す次のステップへ進む。
    /// </summary>
    public class A7TuningModel
    {
        /// <summary>処理を繰り返す間隔(ms)</summary>
        private const int PollingIntervalMs = 100;

        /// <summary>調整中のアンプの状態を読む指令</summary>
        private const short ReadStatusCommand = 0x0000;

        /// <summary>退避しておく Pr2.23 の分類と番号</summary>
        private const int BackupAssortment = 2;
        private const int BackupNo = 23;

        /// <summary>
        /// Lazy creates the single instance on first access to Instance; the private constructor
        /// prevents any other instance.
        /// </summary>
        private static readonly Lazy<A7TuningModel> instance = new Lazy<A7TuningModel>(() => new A7TuningModel());

        /// <summary>
        /// Makes the IsTuning check-and-set in Start and in StopTuning atomic with respect to each
        /// other.
        /// </summary>
        private readonly object lockObject = new object();
        /// <summary>
        /// The task of the step being run. The worker sets it, Next, StopTuning and IsStep4Phase2
        /// read it from other threads, and it is kept after tuning ends.
        /// </summary>
        private TaskStepBase currentTask;
        /// <summary>
        /// volatile so the worker loop sees a stop set by another thread at its next check. Start
        /// clears it; Stop and StopTuning set it.
        /// </summary>
        private volatile bool isStopRequested;

        private A7TuningModel()
        {
        }

        /// <summary>
        /// result carries the PreProcess outcome when a step starts, and at the end it is true only
        /// for Complete.
        /// </summary>
        public delegate void ReceiveAdjustConditionsEventHandler(object sender, A7TuningStatus step, bool result);

        public delegate void CommandErrorAlertMessageEventHandler(object sender, short alert);

        public static A7TuningModel Instance => instance.Value;

        /// <summary>ステップが変わった、または終わったとき</summary>
        public event ReceiveAdjustConditionsEventHandler ReceiveAdjustConditionsEvent;
        /// <summary>アンプがエラーを返したとき（アラート番号）</summary>
        public event CommandErrorAlertMessageEventHandler CommandErrorAlertMessageEvent;
        /// <summary>利用者が中止したとき</summary>
        public event Action<object> StopTuningForUserCancelEvent;
        /// <summary>上位コントローラに動作を求めるとき</summary>
        public event Action<object> MoveRequestPLCCommandEvent;
        /// <summary>上位コントローラに停止を求めるとき</summary>
        public event Action<object> StopRequestPLCCommandEvent;

        /// <summary>調整するアンプ</summary>
        public ServoAmp Target { get; set; }
        /// <summary>調整の設定</summary>
        public A7TuningPreference Pref { get; set; } = new A7TuningPreference();
        /// <summary>調整の結果</summary>
        public A7TuningResult Result { get; private set; } = new A7TuningResult();
        /// <summary>調整後のパラメータ</summary>
        public List<Parameter> TunedParams { get; } = new List<Parameter>();
        /// <summary>調整前のパラメータ</summary>
        public List<Parameter> BkParams { get; } = new List<Parameter>();
        /// <summary>待ち時間の設定の下限(ms)</summary>
        public int WaitTimeSettingLowerLimit { get; } = 0;

        /// <summary>調整中か</summary>
        public bool IsTuning { get; private set; }
        /// <summary>実行中のステップ</summary>
        public A7TuningStatus Step { get; private set; } = A7TuningStatus.Stop;
        /// <summary>ステップ4の後半（反共振の測定）を実行中か</summary>
        public bool IsStep4Phase2 => (this.currentTask as TaskStep4)?.IsPhase2 ?? false;

        /// <summary>
        /// 調整の前にアンプが調整の指令に答えるか確かめる
        /// </summary>
        public bool Prepare()
        {
            // A missing or offline target fails at once without contacting the amp.
            if (this.Target == null || !this.Target.IsOnline)
            {
                return false;
            }

            // Sends the status-read command 0x0000 and succeeds only when the call returns true
            // and reports error 0; the returned status, alert and monitors are discarded.
            byte status = 0;
            byte error = 0;
            short alert = 0;
            var monitors = new A7TuningResult.TuningResultMonitors();
            return this.Target.StartA7Tuning(ReadStatusCommand, ref status, ref error, ref alert, ref monitors) && error == 0;
        }

        /// <summary>調整を始める</summary>
        public void Start()
        {
            // Check and set under the lock, so two overlapping Start calls launch only one worker.
            lock (this.lockObject)
            {
                if (this.IsTuning || this.Target == null)
                {
                    return;
                }

                // Result is replaced with a new object, so code holding the previous Result keeps
                // the old data.
                this.IsTuning = true;
                this.isStopRequested = false;
                this.Result = new A7TuningResult();
            }

            // Start returns immediately; the events raised inside Run arrive on the worker thread.
            Task.Run(() => this.Run());
        }

        /// <summary>利用者の中止</summary>
        public void Stop()
        {
            // Only sets the flag. The worker notices it after the current Process call returns,
            // and its finally block raises the cancel event.
            this.isStopRequested = true;
        }

        /// <summary>上位コントローラの動作が終わったことを処理に伝える</summary>
        public void Next()
        {
            // Does nothing before the first task exists; otherwise it reaches the latest task,
            // even after tuning has ended.
            this.currentTask?.ComplateUpperControllerOperation();
        }

        /// <summary>調整を終える</summary>
        public void StopTuning(A7TuningStatus status)
        {
            // The flag is set before the lock so the worker loop also stops when this call comes
            // from outside Run.
            this.isStopRequested = true;
            lock (this.lockObject)
            {
                // When Run's finally calls again after an outside StopTuning, IsTuning is already
                // false, so the events are not raised twice.
                if (!this.IsTuning)
                {
                    return;
                }

                this.IsTuning = false;
                this.Step = status;
            }

            // On Error the current task's alert number is sent, or 0 when there is no task.
            if (status == A7TuningStatus.Error)
            {
                this.CommandErrorAlertMessageEvent?.Invoke(this, this.currentTask?.TuningAlert ?? 0);
            }

            this.ReceiveAdjustConditionsEvent?.Invoke(this, status, status == A7TuningStatus.Complete);
        }

        /// <summary>調整で変わったパラメータを調整前の値に戻す（RAMへ書く）</summary>
        public bool ResetDiffParams()
        {
            if (this.Target == null)
            {
                return false;
            }

            bool result = true;
            foreach (var backup in this.BkParams)
            {
                // Compares by Id against the first child's setting parameters. A backup with no
                // current match, or with an equal value, is not written.
                var current = this.Target.Childs.FirstOrDefault()?.SettingParameters.FirstOrDefault(p => p.Id == backup.Id);
                if (current != null && current.Value != backup.Value)
                {
                    // With &=, later writes still run after a failure, and the method returns
                    // false if any write failed.
                    result &= this.Target.WriteParameterToRAM(backup.Assrotment, backup.No, backup.Value, true);
                }
            }

            return result;
        }

        /// <summary>
        /// 調整を始める前に、シリーズDBの OneMinuteTuningLimits 表（パラメータ番号と値）の固定値をアンプへ書く（RAMへ書く）。
        /// 呼び出し元（ステップ2の開始ボタン）は false のときパラメータ書込みエラーを出して調整を始めない。
        /// </summary>
        public static bool SendFixedValue(ServoAmp target)
        {
            if (target == null)
            {
                return false;
            }

            // A null table result becomes an empty list, and then nothing is written and the
            // method returns true.
            var limits = (PanatermManager.Instance.GetTableDB<OneMinuteTuningLimitsEntity>(target.ProductNo) ?? new List<OneMinuteTuningLimitsEntity>())
                .Select(e => new OneMinuteTuningLimit(e));
            bool result = true;
            foreach (var limit in limits)
            {
                // Each row's Id is split into a class and a number by the Parameter helpers; the
                // &= behaves as in ResetDiffParams.
                result &= target.WriteParameterToRAM(Parameter.GetAnssrotment(limit.Id), Parameter.GetNo(limit.Id), limit.Value, true);
            }

            return result;
        }

        /// <summary>調整前の Pr2.23 の値をアンプへ書き戻す</summary>
        public bool WriteBackupvalueToPr2_23()
        {
            // Looks up Pr2.23 in BkParams by class 2 and number 23, and returns false when there
            // is no backup or no target.
            var backup = this.BkParams.FirstOrDefault(p => p.Assrotment == BackupAssortment && p.No == BackupNo);
            return backup != null && this.Target != null && this.Target.WriteParameterToRAM(BackupAssortment, BackupNo, backup.Value);
        }

        /// <summary>調整結果のパラメータ（調整前の値と調整後の値）を作る</summary>
        public void SetResultParams()
        {
            // The list is rebuilt on every call. A tuned parameter with no backup of the same Id
            // uses its own value as BeforeValue, so it shows no change.
            this.Result.Params.Clear();
            foreach (var tuned in this.TunedParams)
            {
                var before = this.BkParams.FirstOrDefault(p => p.Id == tuned.Id);
                this.Result.Params.Add(new A7TuningResult.A7TuningResultParams { Parameter = tuned, BeforeValue = before?.Value ?? tuned.Value });
            }
        }

        /// <summary>調整結果の測定データ（最後の波形）を結果に入れる</summary>
        public void SetResultData()
        {
            // Only fills an empty slot, so later calls keep the first waveform captured.
            // LastOrDefault yields null when the list is empty.
            if (this.Target != null && this.Result.ResultWaveGraphicData == null)
            {
                this.Result.ResultWaveGraphicData = this.Target.WaveGraphicDataList.LastOrDefault();
            }
        }

        /// <summary>調整前のパラメータを全てアンプへ書き戻す（調整を途中で終えたとき）</summary>
        public bool Return()
        {
            // Writes every backup, unlike ResetDiffParams, which writes only the values that
            // differ.
            if (this.Target == null)
            {
                return false;
            }

            bool result = true;
            foreach (var backup in this.BkParams)
            {
                result &= this.Target.WriteParameterToRAM(backup.Assrotment, backup.No, backup.Value, true);
            }

            return result;
        }

        /// <summary>
        /// 調整結果のファイル（.omt7）の中身：アンプ、測定日時、調整の設定値・結果のモニタ値、調整前後のパラメータ値
        /// </summary>
        public class AutoAdjustmentA7Item
        {
            /// <summary>
            /// Product and serial numbers are null when the result is saved without a target.
            /// </summary>
            public string ProductNo { get; set; }
            public string SerialNo { get; set; }
            public A7TuningResult TuningResult { get; set; } = new A7TuningResult();
            /// <summary>パラメータID、調整前の値、調整後の値</summary>
            public List<long[]> ParameterValues { get; set; } = new List<long[]>();
        }

        /// <summary>調整結果をファイルに保存する（失敗したときは例外と、そのファイルのパスを返す）</summary>
        public static Exception SaveOmt7(ServoAmp target, string filePath, A7TuningResult result, FrequencyCharacteristicGraphVm frequencyGraph, out string ngFilePath)
        {
            // ngFilePath stays empty on success and holds filePath only when a caught write error
            // occurs.
            ngFilePath = string.Empty;
            // target may be null but result may not. Only the date, data, monitors and step-3
            // monitors are copied, and each parameter becomes the row [Id, BeforeValue, current
            // Value].
            var item = new AutoAdjustmentA7Item
            {
                ProductNo = target?.ProductNo,
                SerialNo = target?.SerialNo,
                TuningResult = new A7TuningResult { MesurementDate = result.MesurementDate, Datas = result.Datas, Monitors = result.Monitors, Step3Monitors = result.Step3Monitors },
                ParameterValues = result.Params.Select(p => new[] { (long)p.Parameter.Id, p.BeforeValue, p.Parameter.Value }).ToList(),
            };
            // Exceptions of the four listed types are returned as the result instead of being
            // thrown; any other exception propagates.
            try
            {
                // Any existing file is overwritten.
                File.WriteAllText(filePath, JsonConvert.SerializeObject(item, Formatting.Indented));
                return null;
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is NotSupportedException || ex is ArgumentException)
            {
                ngFilePath = filePath;
                return ex;
            }
        }

        /// <summary>調整結果のファイルを読む</summary>
        public static FileLoadResult LoadOmt7File(string filePath, out AutoAdjustmentA7Item item)
        {
            item = null;
            // The extension check ignores case, so .OMT7 also passes; any other extension fails
            // before the file is opened.
            if (!string.Equals(Path.GetExtension(filePath), ".omt7", StringComparison.OrdinalIgnoreCase))
            {
                return FileLoadResult.NotSupportExtension;
            }

            try
            {
                var text = File.ReadAllText(filePath);
                // An empty or whitespace-only file gives DataBlankError.
                if (string.IsNullOrWhiteSpace(text))
                {
                    return FileLoadResult.DataBlankError;
                }

                item = JsonConvert.DeserializeObject<AutoAdjustmentA7Item>(text);
                // JSON that parses to null, or that lacks a TuningResult, gives AnotherError; in
                // the second case item is still set.
                return item?.TuningResult == null ? FileLoadResult.AnotherError : FileLoadResult.Success;
            }
            catch (UnauthorizedAccessException)
            {
                // UnauthorizedAccessException is not an IOException, so it gets its own result.
                return FileLoadResult.AcessDeniedError;
            }
            catch (Exception ex) when (ex is IOException || ex is JsonException)
            {
                item = null;
                return FileLoadResult.AnotherError;
            }
        }

        /// <summary>
        /// status is the step most recently requested, and running is the step whose task exists.
        /// They start out different (Step2 versus Stop), which forces the first task to be created.
        /// </summary>
        private void Run()
        {
            var status = A7TuningStatus.Step2;
            var running = A7TuningStatus.Stop;
            try
            {
                while (!this.isStopRequested)
                {
                    if (status != running)
                    {
                        // End statuses stop the loop before CreateTask, so CreateTask never
                        // receives them.
                        if (status == A7TuningStatus.Complete || status == A7TuningStatus.Error || status == A7TuningStatus.Stop)
                        {
                            break;
                        }

                        // Each step gets a fresh task, and the previous task is dropped.
                        this.currentTask = this.CreateTask(status);
                        running = status;
                        this.Step = status;
                        var prepared = this.currentTask.PreProcess();
                        // Listeners hear about every step start, with false when PreProcess
                        // failed.
                        this.ReceiveAdjustConditionsEvent?.Invoke(this, status, prepared);
                        if (!prepared)
                        {
                            status = A7TuningStatus.Error;
                            break;
                        }
                    }

                    // Returning the running step means the step is not finished. For example, the
                    // Step3 task may return Step3 three times, each followed by a 100 ms sleep,
                    // and then return Step4. The next pass then builds TaskStep4 at once without
                    // sleeping.
                    status = this.currentTask.Process();
                    if (status == running)
                    {
                        Thread.Sleep(PollingIntervalMs);
                    }
                }
            }
            finally
            {
                // A stop request while tuning is still active counts as a user cancel: the cancel
                // event fires first, then StopTuning(Stop). Because this is a finally block,
                // IsTuning is also cleared if a task throws.
                if (this.isStopRequested && this.IsTuning)
                {
                    this.StopTuningForUserCancelEvent?.Invoke(this);
                    this.StopTuning(A7TuningStatus.Stop);
                }
                else
                {
                    this.StopTuning(status);
                }
            }
        }

        /// <summary>
        /// Every task shares the model's Target, Pref and Result objects, so all steps write into
        /// the same Result. A status without a task class throws ArgumentOutOfRangeException.
        /// </summary>
        private TaskStepBase CreateTask(A7TuningStatus status)
        {
            TaskStepBase task;
            switch (status)
            {
                case A7TuningStatus.Step2: task = new TaskStep2(this.Target, this.Pref, this.Result); break;
                case A7TuningStatus.Step3: task = new TaskStep3(this.Target, this.Pref, this.Result); break;
                case A7TuningStatus.Step4: task = new TaskStep4(this.Target, this.Pref, this.Result); break;
                case A7TuningStatus.Step5: task = new TaskStep5(this.Target, this.Pref, this.Result); break;
                case A7TuningStatus.Step6_1: task = new TaskStep6_1(this.Target, this.Pref, this.Result); break;
                case A7TuningStatus.Step6_2: task = new TaskStep6_2(this.Target, this.Pref, this.Result); break;
                default: throw new ArgumentOutOfRangeException(nameof(status));
            }

            // Forwards the task's controller requests through the model's events with the task as
            // sender. The event is read when the request is raised, so handlers subscribed later
            // still receive it.
            task.RequestPLCCommandEvent = sender => this.MoveRequestPLCCommandEvent?.Invoke(sender);
            task.StopRequestPLCCommandEvent = sender => this.StopRequestPLCCommandEvent?.Invoke(sender);
            return task;
        }
    }
}
