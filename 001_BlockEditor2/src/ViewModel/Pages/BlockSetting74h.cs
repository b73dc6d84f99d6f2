/*
 * Exposes the parameters of one selected block as bindable properties, and supplies static helpers
 * that turn the same parameter bytes into display strings and titles. UpdateBlockItem must be
 * called with a block before any property is read, because every property reads currentItem. Each
 * setter follows the same order: it records the item with UndoManager.Instance.Do, writes one
 * byte, calls the item's ParameterChanged, and then raises its own change notice. The six monitor
 * settings are packed two per argument, in the high and low bytes of Arg1 to Arg3, while the stop
 * flag and run type share the high and low bytes of Arg5.
 */
using BlockEditor2.Model;
using BlockEditor2.ViewModel.Dialogs;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting74h : PageVMBase
    {
        /// <summary>
        /// このブロックを停止する
        /// </summary>
        public bool StopThisBlock
        {
            get
            {
                // An Arg5_H of 0 means the block is stopped; any other byte value, not only 1,
                // reads as not stopped.
                if(currentItem.Block.Arg5_H == (byte)0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            set
            {
                // The item is recorded before the write so that an undo can bring back the value
                // it held before this change.
                UndoManager.Instance.Do(currentItem!);
                // The setter stores only 0 for true and 1 for false, even though the getter treats
                // every nonzero byte as false.
                if (value) currentItem.Block.Arg5_H = 0;
                else currentItem.Block.Arg5_H = 1;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => StopThisBlock);
            }
        }

        /// <summary>
        /// Only Async is offered as a choice, and a new list is built on each read. If Arg5_L holds
        /// some other value, RunType still returns that value cast to RunTypes even though the list
        /// does not contain it.
        /// </summary>
        public List<RunTypes> RunTypeItems => new() { RunTypes.Async };

        /// <summary>
        /// 連携
        /// </summary>
        public RunTypes RunType
        {
            // The low byte of Arg5 is cast straight to RunTypes with no range check, so the getter
            // can return a value that is not a named member.
            get => (RunTypes)currentItem.Block.Arg5_L;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                currentItem.Block.Arg5_L = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => RunType);
            }
        }

        /// <summary>
        /// Lists every MonitorSettings value in declaration order, rebuilt on each read; it serves
        /// as the shared choice list for all six B_Ctrl properties.
        /// </summary>
        public List<MonitorSettings> MonitorSettingItems => Enum.GetValues(typeof(MonitorSettings)).Cast<MonitorSettings>().ToList();

        /// <summary>
        /// アームの速度異常監視
        /// </summary>
        public MonitorSettings B_Ctrl1
        {
            // B_Ctrl1 to B_Ctrl6 share one pattern: the getter casts a single argument byte to
            // MonitorSettings, and the setter stores the enum value cast back to a byte.
            get => (MonitorSettings)currentItem.Block.Arg1_H;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                // The item is told of the change only after its byte has been written, and this
                // property's notice is raised last.
                currentItem.Block.Arg1_H = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => B_Ctrl1);
            }
        }

        /// <summary>
        /// 搬送物検知信号センサの異常
        /// </summary>
        public MonitorSettings B_Ctrl2
        {
            get => (MonitorSettings)currentItem.Block.Arg1_L;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                currentItem.Block.Arg1_L = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => B_Ctrl2);
            }
        }

        /// <summary>
        /// アームの同時反転開始監視
        /// </summary>
        public MonitorSettings B_Ctrl3
        {
            get => (MonitorSettings)currentItem.Block.Arg2_H;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                currentItem.Block.Arg2_H = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => B_Ctrl3);
            }
        }

        /// <summary>
        /// 搬送物を把持している間に搬送物検知信号を受信した際の監視
        /// </summary>
        public MonitorSettings B_Ctrl4
        {
            get => (MonitorSettings)currentItem.Block.Arg2_L;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                currentItem.Block.Arg2_L = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => B_Ctrl4);
            }
        }

        /// <summary>
        /// アームの反転中にアーム上下端部の位置検知センサから完了信号を受信した際の監視
        /// </summary>
        public MonitorSettings B_Ctrl5
        {
            get => (MonitorSettings)currentItem.Block.Arg3_H;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                currentItem.Block.Arg3_H = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => B_Ctrl5);
            }
        }

        /// <summary>
        /// アームの同時反転開始時に反転中を意味する完了信号を受信した際の監視
        /// </summary>
        public MonitorSettings B_Ctrl6
        {
            get => (MonitorSettings)currentItem.Block.Arg3_L;

            set
            {
                UndoManager.Instance.Do(currentItem!);
                currentItem.Block.Arg3_L = (byte)value; ;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => B_Ctrl6);
            }
        }

        /// <summary>
        /// 引数に従って表示用の"HOLD"などの文字列を返す
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetMonitorSettingsParam(MonitorSettings item)
        {
            // Maps the four named settings to localized resource strings; any other value, such as
            // a stored byte that matches no member, gives an empty string.
            switch (item)
            {
                case MonitorSettings.HOLD: return Properties.Resources.MonitorStateHOLD;
                case MonitorSettings.START: return Properties.Resources.MonitorStateSTART;
                case MonitorSettings.STOP_HOLD: return Properties.Resources.MonitorStateSTOP_HOLD;
                case MonitorSettings.STOP_OFF: return Properties.Resources.MonitorStateSTOP_OFF;
                default: return string.Empty;
            }
        }

        /// <summary>
        /// アームの速度異常監視
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam1(BlockItem item)
        {
            // GetParam1 to GetParam6 read the same bytes, in the same order, as B_Ctrl1 to
            // B_Ctrl6, but from the item passed in rather than from currentItem, so they need no
            // instance. For example, if Arg2_L holds the value of STOP_OFF, GetParam4 returns the
            // STOP_OFF resource text.
            return GetMonitorSettingsParam((MonitorSettings)item.Block.Arg1_H);
        }
        /// <summary>
        /// 搬送物検知信号センサの異常
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam2(BlockItem item)
        {
            return GetMonitorSettingsParam((MonitorSettings)item.Block.Arg1_L);
        }
        /// <summary>
        /// アームの同時反転開始監視
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam3(BlockItem item)
        {
            return GetMonitorSettingsParam((MonitorSettings)item.Block.Arg2_H);
        }
        /// <summary>
        /// 搬送物を把持している間に搬送物検知信号を受信した際の監視
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam4(BlockItem item)
        {
            return GetMonitorSettingsParam((MonitorSettings)item.Block.Arg2_L);
        }
        /// <summary>
        /// アームの反転中にアーム上下端部の位置検知センサから完了信号を受信した際の監視
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam5(BlockItem item)
        {
            return GetMonitorSettingsParam((MonitorSettings)item.Block.Arg3_H);
        }
        /// <summary>
        /// アームの同時反転開始時に反転中を意味する完了信号を受信した際の監視
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam6(BlockItem item)
        {
            return GetMonitorSettingsParam((MonitorSettings)item.Block.Arg3_L);
        }


        /// <summary>
        /// パラメータ1のタイトルを返す
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle1()
        {
            // Each title comes from the resource key named after the matching property, so
            // GetParamTitle n labels the value returned by GetParam n.
            return Properties.Resources.B_Ctrl1;
        }
        /// <summary>
        /// パラメータ2のタイトルを返す
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle2()
        {
            return Properties.Resources.B_Ctrl2;
        }
        /// <summary>
        /// パラメータ3のタイトルを返す
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle3()
        {
            return Properties.Resources.B_Ctrl3;
        }
        /// <summary>
        /// パラメータ4のタイトルを返す
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle4()
        {
            return Properties.Resources.B_Ctrl4;
        }
        /// <summary>
        /// パラメータ5のタイトルを返す
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle5()
        {
            return Properties.Resources.B_Ctrl5;
        }
        /// <summary>
        /// パラメータ6のタイトルを返す
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle6()
        {
            return Properties.Resources.B_Ctrl6;
        }

        /// <summary>
        /// Only UpdateBlockItem assigns this field. The null! initializer silences the nullable
        /// warning, so reading any property before that call fails on a null reference.
        /// </summary>
        private BlockItem currentItem = null!;

        /// <summary>
        /// ブロック設定画面情報を更新する
        /// </summary>
        /// <param name="selected">選択されたブロック要素情報</param>
        public void UpdateBlockItem(BlockItem selected)
        {
            // The item is replaced first, and then notices are raised for all properties so that
            // bound views reread every value from the new block.
            currentItem = selected;
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Blockプロパティを再取得させる
        /// </summary>
        public override void ParameterChanged()
        {
            // Rather than working out which byte changed, this override raises notices for all
            // properties so that everything is read again from the block.
            RaiseAllPropertyChanged();
        }
    }
}
