/*
 * Holds the settings saved in and loaded from a gnt file. These cover the adjustment table rows,
 * speed and acceleration, the warm-up and minimum-torque search values, the automatic correction
 * limits, the gantry table dialog inputs, a comment, and device info for each axis. The copy
 * constructor and Equals cover the same members: every data member except Axis1 and Axis2. So a
 * copy compares equal to its source as long as AdjustmentItem's copy constructor and Equals agree,
 * and device info never makes two files differ.
 */
using Minas6Tools.Common;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.Serialization;
using Gantry.ViewModel;
using Gantry.ViewModel.Dialogs;

namespace Gantry.Model
{
    /// <summary>
    /// GNTファイル保存内容
    /// </summary>
    [DataContract(IsReference = true)]
    internal class GntFile
    {

        /// <summary>
        /// AdjustmentItems starts empty and both Device members start as new instances, through
        /// their initializers.
        /// </summary>
        public GntFile()
        {
        }
        /// <summary>
        /// Copies every data member except Axis1 and Axis2, which keep their fresh Device defaults.
        /// </summary>
        public GntFile(GntFile gntFile)
        {
            //Adjustment
            Version = gntFile.Version;
            // Each row is rebuilt with new AdjustmentItem(item), so the copy holds its own row
            // objects, and editing one file's rows does not touch the other's.
            AdjustmentItems.Clear();
            foreach (var item in gntFile.AdjustmentItems)
            {
                AdjustmentItems.Add(new AdjustmentItem(item));
            }

            // The remaining members are value types, an enum, or an immutable string, so plain
            // assignment fully separates the copy.
            Speed = gntFile.Speed;
            AccelarationTime = gntFile.AccelarationTime;

            // MinTorqueSearch
            WarmUpDelta = gntFile.WarmUpDelta;
            WarmUpSpeed = gntFile.WarmUpSpeed;
            WarmUpAccelarationTime = gntFile.WarmUpAccelarationTime;
            WarmUpCount = gntFile.WarmUpCount;
            WarmUpSkipTorque = gntFile.WarmUpSkipTorque;
            MaxDelta = gntFile.MaxDelta;
            SearchStep = gntFile.SearchStep;

            // Automatic Correction
            TorqueDiffLimit = gntFile.TorqueDiffLimit;
            CmdPosErrorLimit = gntFile.CmdPosErrorLimit;
            IsRepeatedCorrection = gntFile.IsRepeatedCorrection;

            // GantryTable
            GantryTableDialogStartPosition = gntFile.GantryTableDialogStartPosition;
            GantryTableDialogEndPosition = gntFile.GantryTableDialogEndPosition;
            GantryTableDialogInputType = gntFile.GantryTableDialogInputType;
            GantryTableDialogStepValue = gntFile.GantryTableDialogStepValue;
            GantryTableDialogCountValue = gntFile.GantryTableDialogCountValue;
            Comment = gntFile.Comment;
            IsPauseResumePerformed = gntFile.IsPauseResumePerformed;
            SelectedMethodIndex = gntFile.SelectedMethodIndex;
        }

        /// <summary>
        /// Version
        /// </summary>
        [DataMember]
        public int Version { get; set; }

        /// <summary>
        /// Adjustment Data Grid
        /// </summary>
        [DataMember]
        public ObservableCollection<AdjustmentItem> AdjustmentItems { get; set; } = new ObservableCollection<AdjustmentItem>();

        /// <summary>
        /// Speed 50000 [min-1]
        /// </summary>
        [DataMember]
        public long Speed { get; set; }

        /// <summary>
        /// AccelarationTime 100 [ms]
        /// </summary>
        [DataMember]
        public long AccelarationTime { get; set; }

        /// <summary>
        /// WarmUp 
        /// Torque Delta 5 [%]
        /// </summary>
        [DataMember]
        public int WarmUpDelta { get; set; }

        /// <summary>
        /// WarmUp 
        /// Speed 50000 [min-1]
        /// </summary>
        [DataMember]
        public long WarmUpSpeed { get; set; }

        /// <summary>
        /// WarmUp 
        /// AccelarationTime 100 [ms]
        /// </summary>
        [DataMember]
        public long WarmUpAccelarationTime { get; set; }

        /// <summary>
        /// WarmUp 
        /// Count 1
        /// </summary>
        [DataMember]
        public int WarmUpCount { get; set; }

        /// <summary>
        /// WarmUp 
        /// Skip Torque 10 [%]
        /// </summary>
        [DataMember]
        public int WarmUpSkipTorque { get; set; }

        /// <summary>
        /// WarmUp 
        /// Max Torque Delta 100 [%]
        /// </summary>
        [DataMember]
        public int MaxDelta { get; set; }

        /// <summary>
        /// WarmUp Search 
        /// Delta 1-Max [%]
        /// </summary>
        [DataMember]
        public int SearchStep { get; set; }

        /// <summary>
        /// Automatic Correction Setting
        /// 14hex
        /// </summary>
        [DataMember]
        public int TorqueDiffLimit { get; set; }

        /// <summary>
        /// Automatic Correction Setting
        /// 17hex
        /// </summary>
        [DataMember]
        public int CmdPosErrorLimit { get; set; }

        /// <summary>
        /// Automatic Correction Setting
        /// 13hex
        /// </summary>
        [DataMember]
        public bool IsRepeatedCorrection { get; set; }

        /// <summary>
        /// GantryTable位置情報
        /// </summary>
        [DataMember]
        public int GantryTableDialogStartPosition { get; set; }

        /// <summary>
        /// GantryTable位置情報
        /// </summary>
        [DataMember]
        public int GantryTableDialogEndPosition { get; set; }

        /// <summary>
        /// GantryTable位置情報
        /// </summary>
        [DataMember]
        public GantryTableDialogVm.InputTypes GantryTableDialogInputType { get; set; }

        /// <summary>
        /// GantryTable位置情報
        /// </summary>
        [DataMember]
        public int GantryTableDialogStepValue { get; set; }

        /// <summary>
        /// GantryTable位置情報
        /// </summary>
        [DataMember]
        public int GantryTableDialogCountValue { get; set; }

        /// <summary>
        /// Comment
        /// </summary>
        [DataMember]
        public string Comment { get; set; }

        /// <summary>
        /// 調整完了時にPause/Resumeを実施した場合はTrue
        /// </summary>
        [DataMember]
        public bool IsPauseResumePerformed { get; set; }

        /// <summary>
        /// 計測方法
        /// </summary>
        [DataMember]
        public int SelectedMethodIndex { get; set; }

        /// <summary>
        /// 1軸目の機器情報
        /// </summary>
        [DataMember]
        public Device Axis1 { get; set; } = new Device();

        /// <summary>
        /// 2軸目の機器情報
        /// </summary>
        [DataMember]
        public Device Axis2 { get; set; } = new Device();

        /// <summary>
        /// 比較（可変項目以外で比較）
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            // The types must match exactly, so an instance of a derived class never equals a
            // GntFile.
            if (obj == null || this.GetType() != obj.GetType())
            {
                return false;
            }

            var comparedFile = (GntFile)obj;
            // Members are compared one after another, and the first mismatch returns false.
            if(Version != comparedFile.Version)
            {
                return false;
            }
            // The row counts must match before the loop, which compares rows pairwise in order
            // with AdjustmentItem.Equals; the same rows in a different order are unequal.
            if (AdjustmentItems.Count != comparedFile.AdjustmentItems.Count)
            {
                return false;
            }
            // The loop bound uses the other file's count, which equals this one's after the check
            // above.
            for (int i = 0; i < comparedFile.AdjustmentItems.Count; i++)
            {
                if (AdjustmentItems[i].Equals(comparedFile.AdjustmentItems[i]) == false)
                {
                    return false;
                }
            }
            if (Speed != comparedFile.Speed)
            {
                return false;
            }
            if (AccelarationTime != comparedFile.AccelarationTime)
            {
                return false;
            }
            if (WarmUpDelta != comparedFile.WarmUpDelta)
            {
                return false;
            }
            if (WarmUpSpeed != comparedFile.WarmUpSpeed)
            {
                return false;
            }
            if (WarmUpAccelarationTime != comparedFile.WarmUpAccelarationTime)
            {
                return false;
            }
            if (WarmUpCount != comparedFile.WarmUpCount)
            {
                return false;
            }
            if (WarmUpSkipTorque != comparedFile.WarmUpSkipTorque)
            {
                return false;
            }
            if (MaxDelta != comparedFile.MaxDelta)
            {
                return false;
            }
            if (SearchStep != comparedFile.SearchStep)
            {
                return false;
            }
            if (TorqueDiffLimit != comparedFile.TorqueDiffLimit)
            {
                return false;
            }
            if (CmdPosErrorLimit != comparedFile.CmdPosErrorLimit)
            {
                return false;
            }
            if (GantryTableDialogStartPosition != comparedFile.GantryTableDialogStartPosition)
            {
                return false;
            }
            if (GantryTableDialogEndPosition != comparedFile.GantryTableDialogEndPosition)
            {
                return false;
            }
            // The input type is an enum and compares by value.
            if (GantryTableDialogInputType != comparedFile.GantryTableDialogInputType)
            {
                return false;
            }
            if (GantryTableDialogStepValue != comparedFile.GantryTableDialogStepValue)
            {
                return false;
            }
            if (GantryTableDialogCountValue != comparedFile.GantryTableDialogCountValue)
            {
                return false;
            }
            if (IsRepeatedCorrection != comparedFile.IsRepeatedCorrection)
            {
                return false;
            }
            // Axis1 and Axis2 device info are not part of equality.
            if (Comment != comparedFile.Comment)
            {
                // A null Comment and an empty one count as different, because string inequality
                // treats null as distinct from "".
                return false;
            }
            if (IsPauseResumePerformed != comparedFile.IsPauseResumePerformed)
            {
                return false;
            }
            if (SelectedMethodIndex != comparedFile.SelectedMethodIndex)
            {
                return false;
            }

            // Reached only when all 22 compared members match.
            return true;
        }

        /// <summary>
        /// GetHashCode
        /// </summary>
        /// <returns>HashCode</returns>
        public override int GetHashCode()
        {
            // A constant keeps GetHashCode consistent with Equals, which compares mutable members;
            // every instance gets the same hash code.
            return 0;
        }
    }
}
