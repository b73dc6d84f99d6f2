/*
 * Keeps one measurement row: a number, an entered position and a correction quantity, plus eight
 * nullable double results that other code computes and stores in the Calc properties. Each Calc
 * value has a read-only integer counterpart that is null while the value is unset and otherwise
 * rounded with halves going up, and each Calc setter raises the change notification for that
 * rounded counterpart rather than for itself. The Convert group mirrors the plain group one for
 * one. The two Read properties are plain auto-properties without notification.
 */
namespace Gantry.ViewModel
{
    using System.Linq.Expressions;
    using SolveRex.ViewModel;
    using System;
    
    /// <summary>
    /// レーザー干渉計アイテム
    /// </summary>
    public class LaserInterferometerItem : ViewModelBase
    {
        /// <summary>
        /// No
        /// </summary>
        private Nullable<int> no;

        /// <summary>
        /// 任意数値
        /// </summary>
        private Nullable<decimal> position;
        
        /// <summary>
        /// 補正量
        /// </summary>
        private Nullable<int> correctionQuantity;

        /// <summary>
        /// 計算補正実位置
        /// </summary>
        private Nullable<double> calcActualPosition;

        /// <summary>
        /// 計算アンプ表示位置
        /// </summary>
        private Nullable<double> calcAmpPosition;

        /// <summary>
        /// 計算値
        /// </summary>
        private Nullable<double> calcCorrectionValue;

        /// <summary>
        /// 計算パルス数
        /// </summary>
        private Nullable<double> calcCorrectionPulse;

        /// <summary>
        /// 計算補正実位置
        /// </summary>
        private Nullable<double> calcActualConvertPosition;

        /// <summary>
        /// 計算アンプ表示位置
        /// </summary>
        private Nullable<double> calcAmpConvertPosition;

        /// <summary>
        /// 計算値
        /// </summary>
        private Nullable<double> calcCorrectionConvertValue;

        /// <summary>
        /// 計算パルス数
        /// </summary>
        private Nullable<double> calcCorrectionConvertPulse;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public LaserInterferometerItem()
        {
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="no">No</param>
        /// <param name="position">任意数値</param>
        /// <param name="quantity">補正量</param>
        public LaserInterferometerItem(int no, decimal position, int quantity)
        {
            // Going through the setters raises a notification for each of the three inputs; all
            // Calc results stay null, so every rounded property is null until they are assigned.
            this.No = no;
            this.Position = position;
            this.CorrectionQuantity = quantity;
        }

#region プロパティ

        /// <summary>
        /// Gets or sets 番号
        /// </summary>
        public Nullable<int> No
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
        /// Gets or sets 任意数値
        /// </summary>
        public Nullable<decimal> Position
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
        /// Gets or sets 補正量
        /// </summary>
        public Nullable<int> CorrectionQuantity
        {
            get
            {
                return this.correctionQuantity;
            }

            set
            {
                this.correctionQuantity = value;
                this.OnPropertyChanged(() => this.CorrectionQuantity);
            }
        }

        /// <summary>
        /// Gets 補正実位置
        /// </summary>
        public Nullable<long> ActualPosition
        {
            get
            {
                // An unset calculation gives null rather than 0, so a bound cell can stay blank.
                if (!this.CalcActualPosition.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcActualPosition < 0)
                {
                    // Negative values use Floor(x + 0.5), which moves halves toward positive
                    // infinity: -2.5 becomes -2 and -2.6 becomes -3.
                    return (long)Math.Floor((double)CalcActualPosition + 0.5);
                }

                // Zero and positive values round halves away from zero, 2.5 to 3, so both branches
                // round a half upward: 0.5 becomes 1 while -0.5 becomes 0.
                return (long)Math.Round((double)this.CalcActualPosition, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// アンプ表示位置
        /// </summary>
        public Nullable<int> AmpPosition
        {
            get
            {
                if (!this.CalcAmpPosition.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcAmpPosition < 0)
                {
                    // Same half-up rule as ActualPosition but narrowed to int: -7.5 becomes -7 and
                    // -7.51 becomes -8.
                    return (int)Math.Floor((double)CalcAmpPosition + 0.5);
                }

                // 7.5 becomes 8 and 7.49 becomes 7 here.
                return (int)Math.Round((double)this.CalcAmpPosition, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// 補正値
        /// </summary>
        public Nullable<long> CorrectionValue
        {
            get
            {
                // Null passes through unchanged, as for the positions.
                if (!this.CalcCorrectionValue.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcCorrectionValue < 0)
                {
                    // The correction value rounds like the positions and is returned as long, for
                    // example -0.5 to 0 and -1.5 to -1.
                    return (long)Math.Floor((double)CalcCorrectionValue + 0.5);
                }

                // 1.5 becomes 2.
                return (long)Math.Round((double)this.CalcCorrectionValue, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// 補正パルス値
        /// </summary>
        public Nullable<int> CorrectionPulse
        {
            get
            {
                if (!this.CalcCorrectionPulse.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcCorrectionPulse < 0)
                {
                    // Pulse counts are returned as int; -3.5 pulses become -3.
                    return (int)Math.Floor((double)CalcCorrectionPulse + 0.5);
                }

                // 3.5 pulses become 4.
                return (int)Math.Round((double)this.CalcCorrectionPulse, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// 反転補正実位置
        /// </summary>
        public Nullable<long> ActualConvertPosition
        {
            get
            {
                if (!this.CalcActualConvertPosition.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcActualConvertPosition < 0)
                {
                    // The mirrored actual position follows the same rule, so -10.5 gives -10 and
                    // -10.6 gives -11.
                    return (long)Math.Floor((double)CalcActualConvertPosition + 0.5);
                }

                // 10.5 gives 11 as a long.
                return (long)Math.Round((double)this.CalcActualConvertPosition, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// 反転アンプ表示位置
        /// </summary>
        public Nullable<int> AmpConvertPosition
        {
            get
            {
                if (!this.CalcAmpConvertPosition.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcAmpConvertPosition < 0)
                {
                    // For the mirrored amplifier position -0.4 gives 0 and -0.6 gives -1.
                    return (int)Math.Floor((double)CalcAmpConvertPosition + 0.5);
                }

                // 0.4 gives 0 and 0.6 gives 1.
                return (int)Math.Round((double)this.CalcAmpConvertPosition, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// 反転補正値
        /// </summary>
        public Nullable<long> CorrectionConvertValue
        {
            get
            {
                if (!this.CalcCorrectionConvertValue.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcCorrectionConvertValue < 0)
                {
                    // -100.5 becomes -100 for the mirrored correction value.
                    return (long)Math.Floor((double)CalcCorrectionConvertValue + 0.5);
                }

                // 100.5 becomes 101.
                return (long)Math.Round((double)this.CalcCorrectionConvertValue, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// 反転補正パルス値
        /// </summary>
        public Nullable<int> CorrectionConvertPulse
        {
            get
            {
                if (!this.CalcCorrectionConvertPulse.HasValue)
                {
                    // 値を返さない
                    return null;
                }

                // 値があれば四捨五入する
                if (this.CalcCorrectionConvertPulse < 0)
                {
                    // -1.5 mirrored pulses become -1.
                    return (int)Math.Floor((double)CalcCorrectionConvertPulse + 0.5);
                }

                // 1.5 mirrored pulses become 2.
                return (int)Math.Round((double)this.CalcCorrectionConvertPulse, MidpointRounding.AwayFromZero);
            }
        }

        /// <summary>
        /// ドライバから読み出すアンプ表示位置(thru値)
        /// </summary>
        public int? ReadAmpPosition { get; set; }

        /// <summary>
        /// ドライバから読み出すパルス値(thru値)
        /// </summary>
        public int? ReadCorrectionPulse { get; set; }
        
        /// <summary>
        /// Gets or sets 計算実位置
        /// </summary>
        public Nullable<double> CalcActualPosition
        {
            get
            {
                return this.calcActualPosition;
            }

            set
            {
                this.calcActualPosition = value;
                // Only the rounded ActualPosition is notified; a binding to CalcActualPosition
                // itself is not told of the change.
                this.OnPropertyChanged(() => this.ActualPosition);
            }
        }

        /// <summary>
        /// Gets or sets 計算アンプ表示位置
        /// </summary>
        public Nullable<double> CalcAmpPosition
        {
            get
            {
                return this.calcAmpPosition;
            }

            set
            {
                this.calcAmpPosition = value;
                // Notifies the rounded AmpPosition, whose value is derived from this field on
                // every read.
                this.OnPropertyChanged(() => this.AmpPosition);
            }
        }

        /// <summary>
        /// Gets or sets 計算補正値
        /// </summary>
        public Nullable<double> CalcCorrectionValue
        {
            get
            {
                return this.calcCorrectionValue;
            }

            set
            {
                this.calcCorrectionValue = value;
                // Notifies CorrectionValue, which re-reads and re-rounds this field when bindings
                // ask for it.
                this.OnPropertyChanged(() => this.CorrectionValue);
            }
        }

        /// <summary>
        /// Gets or sets 計算補正パルス値
        /// </summary>
        public Nullable<double> CalcCorrectionPulse
        {
            get
            {
                return this.calcCorrectionPulse;
            }

            set
            {
                this.calcCorrectionPulse = value;
                // Notifies CorrectionPulse; assigning null makes that property null as well.
                this.OnPropertyChanged(() => this.CorrectionPulse);
            }
        }

        /// <summary>
        /// Gets or sets 反転計算実位置
        /// </summary>
        public Nullable<double> CalcActualConvertPosition
        {
            get
            {
                return this.calcActualConvertPosition;
            }

            set
            {
                this.calcActualConvertPosition = value;
                // Notifies the mirrored ActualConvertPosition, not this raw value.
                this.OnPropertyChanged(() => this.ActualConvertPosition);
            }
        }

        /// <summary>
        /// Gets or sets 反転計算アンプ表示位置
        /// </summary>
        public Nullable<double> CalcAmpConvertPosition
        {
            get
            {
                return this.calcAmpConvertPosition;
            }

            set
            {
                this.calcAmpConvertPosition = value;
                // Notifies the mirrored AmpConvertPosition, rounded to int on each read.
                this.OnPropertyChanged(() => this.AmpConvertPosition);
            }
        }

        /// <summary>
        /// Gets or sets 反転計算補正値
        /// </summary>
        public Nullable<double> CalcCorrectionConvertValue
        {
            get
            {
                return this.calcCorrectionConvertValue;
            }

            set
            {
                this.calcCorrectionConvertValue = value;
                // Notifies the mirrored CorrectionConvertValue, rounded to long on each read.
                this.OnPropertyChanged(() => this.CorrectionConvertValue);
            }
        }

        /// <summary>
        /// Gets or sets 反転計算補正パルス値
        /// </summary>
        public Nullable<double> CalcCorrectionConvertPulse
        {
            get
            {
                return this.calcCorrectionConvertPulse;
            }

            set
            {
                this.calcCorrectionConvertPulse = value;
                // Notifies the mirrored CorrectionConvertPulse; assigning null blanks it.
                this.OnPropertyChanged(() => this.CorrectionConvertPulse);
            }
        }
#endregion
    }
}
