/*
 * Holds the state of one adjustment point for data binding and data-contract serialization: run
 * state, number, positions, correction values, torque limits and the list of search results behind
 * them. Every setter raises a change notification, and setting the command value or the combined
 * CorrectionValue also re-notifies the derived CorrectionTorqueAverage, which reads the average of
 * the search item chosen by CorrectionIndex. Equality compares fields one by one including each
 * search item in order, and the copy constructor fills its own list with new SearchItem objects.
 * Position has no DataMember, so it is not part of the serialized form.
 */
using System.Runtime.Serialization;

namespace Gantry.ViewModel
{
    using SolveRex.ViewModel;
    using System.Collections.Generic;

    /// <summary>
    /// 原点調整アイテムクラス.
    /// </summary>
    [DataContract(IsReference = true)]
    public class AdjustmentItem : ViewModelBase
    {
        /// <summary>
        /// ラン動作状態.
        /// </summary>
        public enum RunStateTypes
        {
            /// <summary>未調整.</summary>
            [DataMember]
            NotAdjusted = 0,
            
            /// <summary>調整中.</summary>
            [DataMember]
            Adjusting = 1,
            
            /// <summary>中止.</summary>
            [DataMember]
            Cancel = 2,
            
            /// <summary>調整済みOK.</summary>
            [DataMember]
            AdjustedOK = 3,
            
            /// <summary>調整済みNG.</summary>
            [DataMember]
            AdjustedNG = 4,

			/// <summary>割り切れ誤差NG</summary>
            [DataMember]
			GearRatioErr = 5
        }

        #region フィールド
        /// <summary>ラン動作状態.</summary>
        private RunStateTypes runState;

        /// <summary>番号.</summary>
        private int no;

        /// <summary>位置.</summary>
        private int position;
        /// <summary>アンプ表示位置.</summary>
        private int ampPosition;
        /// <summary>補正実位置.</summary>
        private int actualPosition;

        /// <summary>補正指令値.</summary>
        private int commandValue;

        /// <summary>補正パルス数.</summary>
        private int pulseValue;

        /// <summary>探索回数.</summary>
        private int searchCount;

        /// <summary>最大トルク.</summary>
        private double maxTorque;

        /// <summary>最小トルク.</summary>
        private double minTorque;

        /// <summary>探索アイテムリスト.</summary>
        private List<SearchItem> searchItems = new List<SearchItem>();

        #endregion

        #region プロパティ

        /// <summary>
        /// Gets or sets 動作状態.
        /// </summary>
        [DataMember]
        public RunStateTypes RunState
        {
            get
            {
                return this.runState;
            }

            set
            {
                this.runState = value;
                this.OnPropertyChanged(() => this.RunState);
            }
        }

        /// <summary>
        /// Gets or sets No.
        /// </summary>
        [DataMember]
        public int No
        {
            get
            {
                return this.no;
            }

            set
            {
                this.no = value;
                this.OnPropertyChanged(() => this.No);
            }
        }

        /// <summary>
        /// Gets or sets 位置.
        /// </summary>
        public int Position
        {
            get
            {
                return this.position;
            }

            set
            {
                this.position = value;
                this.OnPropertyChanged(() => this.Position);
            }
        }

        /// <summary>
        /// Gets or sets アンプ表示位置.
        /// </summary>
        [DataMember]
        public int AmpPosition
        {
            get
            {
                return this.ampPosition;
            }

            set
            {
                this.ampPosition = value;
                this.OnPropertyChanged(() => this.AmpPosition);
            }
        }

        /// <summary>
        /// Gets or sets 補正実位置.
        /// </summary>
        [DataMember]
        public int ActualPosition
        {
            get
            {
                return this.actualPosition;
            }

            set
            {
                this.actualPosition = value;
                this.OnPropertyChanged(() => this.ActualPosition);
            }
        }

        /// <summary>
        /// Gets or sets 補正指令値.
        /// </summary>
        [DataMember]
        public int CorrectionCommandValue
        {
            get
            {
                return this.commandValue;
            }

            set
            {
                this.commandValue = value;
                this.OnPropertyChanged(() => this.CorrectionCommandValue);
                // CorrectionTorqueAverage has no setter of its own, so bindings to it are
                // refreshed only from here and from the CorrectionValue setter.
                this.OnPropertyChanged(() => this.CorrectionTorqueAverage);
            }
        }

        /// <summary>
        /// Gets or sets パルス値.
        /// </summary>
        [DataMember]
        public int CorrectionPulseValue
        {
            get
            {
                return this.pulseValue;
            }

            set
            {
                // Setting only the pulse leaves the command value as it was, so CorrectionValue,
                // which reads the pulse, can then differ from CorrectionCommandValue.
                this.pulseValue = value;
                this.OnPropertyChanged(() => this.CorrectionPulseValue);
            }
        }

        /// <summary>
        /// Gets or sets 集計表での指令パルスと実パルス同じ表示で見やすいので
        /// </summary>
        [DataMember]
        public int CorrectionValue
        {
            get
            {
                // The getter reports the pulse value; the command value is not consulted.
                return this.pulseValue;
            }

            set
            {
                // Both fields get the same number, e.g. setting 120 makes CorrectionCommandValue
                // and CorrectionPulseValue both 120, and all four dependent properties are
                // notified so every bound column refreshes.
                this.commandValue = value;
                this.pulseValue = value;
                this.OnPropertyChanged(() => this.CorrectionValue);
                this.OnPropertyChanged(() => this.CorrectionCommandValue);
                this.OnPropertyChanged(() => this.CorrectionTorqueAverage);
                this.OnPropertyChanged(() => this.CorrectionPulseValue);
            }
        }

        /// <summary>
        /// Gets or sets 補正時の探索番号.
        /// </summary>
        [DataMember]
        public int CorrectionIndex { get; set; }

        /// <summary>
        /// Gets or sets 探索回数.
        /// </summary>
        [DataMember]
        public int SearchCount
        {
            get
            {
                return this.searchCount;
            }

            set
            {
                this.searchCount = value;
                this.OnPropertyChanged(() => this.SearchCount);
            }
        }

        /// <summary>
        /// Gets or sets 最大トルク.
        /// </summary>
        [DataMember]
        public double MaxTorque
        {
            get
            {
                return this.maxTorque;
            }

            set
            {
                this.maxTorque = value;
                this.OnPropertyChanged(() => this.MaxTorque);
            }
        }

        /// <summary>
        /// Gets or sets 最小トルク.
        /// </summary>
        [DataMember]
        public double MinTorque
        {
            get
            {
                return this.minTorque;
            }

            set
            {
                this.minTorque = value;
                this.OnPropertyChanged(() => this.MinTorque);
            }
        }

        /// <summary>
        /// 補正するトルクの平均値
        /// </summary>
        public double CorrectionTorqueAverage
        {
            get
            {
                // An empty list gives 0, so the bound average has a value before any search
                // results exist.
                if (this.searchItems.Count == 0)
                {
                    return 0;
                }

                // With items present, CorrectionIndex must be a valid index into SearchItems; a
                // null average on the chosen item shows as 0, e.g. index 2 whose TorqueAverage is
                // null gives 0.
                return this.SearchItems[this.CorrectionIndex].TorqueAverage ?? 0;
            }
        }

        /// <summary>
        /// Gets or sets 探索アイテムリスト.
        /// </summary>
        [DataMember]
        public List<SearchItem> SearchItems
        {
            get
            {
                return this.searchItems;
            }

            set
            {
                this.searchItems = value;
                this.OnPropertyChanged(() => this.SearchItems);
            }
        }

        /// <summary>
        /// 補正実行ボタンの状態 
        /// </summary>
        public bool CanExecute
        {
            // ここの判定内容が、UIの「補正実行」のIsEnabledの判定になります。
            get { return true; }
        }
        #endregion

        #region メソッド

        /// <summary>
        /// 等価比較
        /// </summary>
        /// <param name="obj">比較するオブジェクト.</param>
        /// <returns>比較の結果</returns>
        public override bool Equals(object obj)
        {
            // The exact runtime types must match, so an instance of a derived type never equals a
            // base instance.
            if ((obj == null) || (this.GetType() != obj.GetType()))
            {
                return false;
            }

            // The cast cannot fail here because the runtime types were just found equal.
            AdjustmentItem point = (AdjustmentItem)obj;

            // double.Equals is used for the torques, so two NaN values count as equal, unlike with
            // the == operator.
            if (!this.MaxTorque.Equals(point.MaxTorque))
            {
                return false;
            }

            if (!this.MinTorque.Equals(point.MinTorque))
            {
                return false;
            }

            if (this.No != point.No)
            {
                return false;
            }

            if (this.Position != point.Position)
            {
                return false;
            }

            if (this.RunState != point.RunState)
            {
                return false;
            }

            if (this.SearchCount != point.SearchCount)
            {
                return false;
            }

            // Lists of different length are unequal at once; otherwise items are compared pairwise
            // in list order, so the same items in another order make the points unequal.
            if (this.SearchItems.Count != point.SearchItems.Count)
            {
                return false;
            }

            for (int i = 0; i < this.SearchItems.Count; i++)
            {
                if (!this.SearchItems[i].Equals(point.SearchItems[i]))
                {
                    return false;
                }
            }

            // The correction command, pulse and index are checked after the searches, so equal
            // searches with a different correction selection still make the points unequal.
            if (this.CorrectionCommandValue != point.CorrectionCommandValue)
            {
                return false;
            }

            if (this.CorrectionPulseValue != point.CorrectionPulseValue)
            {
                return false;
            }

            if (this.CorrectionIndex != point.CorrectionIndex)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// ハッシュコード取得
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // A constant hash keeps equal items hashing alike however their fields change while
            // stored in a hashed collection, at the cost that every item lands in one bucket.
            return 0;
        }

        /// <summary>
        /// コンストラクタ.
        /// </summary>
        public AdjustmentItem()
        {
        }

        /// <summary>
        /// コピーコンストラクタ.
        /// </summary>
        /// <param name="adjustmentItem">原点調整アイテムクラス.</param>
        public AdjustmentItem(AdjustmentItem adjustmentItem)
        {
            // Values are copied through the property setters, so each assignment raises its change
            // notification while the new object is being built.
            this.RunState = adjustmentItem.RunState;
            this.No = adjustmentItem.No;
            this.Position = adjustmentItem.Position;
            this.CorrectionCommandValue = adjustmentItem.CorrectionCommandValue;
            this.CorrectionPulseValue = adjustmentItem.CorrectionPulseValue;
            this.SearchCount = adjustmentItem.SearchCount;
            this.MaxTorque = adjustmentItem.MaxTorque;
            this.MinTorque = adjustmentItem.MinTorque;
            // The list created by the field initializer is refilled with SearchItem objects built
            // from each source item, so the copy and the source never share one list.
            this.SearchItems.Clear();
            foreach (SearchItem searchItem in adjustmentItem.SearchItems)
            {
                this.SearchItems.Add(new SearchItem(searchItem));
            }

            // CorrectionIndex is copied as is, so it selects the same position in the copied list
            // as in the source.
            this.CorrectionIndex = adjustmentItem.CorrectionIndex;
        }
        #endregion
    }
}
