/*
 * Holds one search sample: two positions, per-axis and overall torque, direction, an optional
 * torque average and a warm-up value. It can be copied, serialized by data contract and compared
 * by value.
 */
using SolveRex.ViewModel;
using System;
using System.Runtime.Serialization;

namespace Gantry.ViewModel
{
	/// <summary>
	/// With IsReference set, the serializer keeps object identity, so an item referenced twice is
	/// written once and comes back as one shared instance.
	/// </summary>
	[DataContract(IsReference = true)]
	public class SearchItem: ViewModelBase
	{
		#region 생성자

		public SearchItem()
		{

		}

		/// <summary>
		/// Copies all eight data members; passing null throws when the first property is read.
		/// </summary>
		public SearchItem(SearchItem searchItem)
		{
			this.PositionY1 = searchItem.PositionY1;
			this.PositionY2 = searchItem.PositionY2;
			this.TorqueY1 = searchItem.TorqueY1;
			this.TorqueY2 = searchItem.TorqueY2;
			this.Torque = searchItem.Torque;
			this.Direction = searchItem.Direction;
			this.TorqueAverage = searchItem.TorqueAverage;
			this.WarmUpDone = searchItem.WarmUpDone;
		}
		#endregion

		#region 프로퍼티

		[DataMember]
		public int PositionY1
		{
			get;
			set;
		}

		[DataMember]
		public int PositionY2
		{
			get;
			set;
		}

		[DataMember]
		public double TorqueY1
		{
			get;
			set;
		}

		[DataMember]
		public double TorqueY2
		{
			get;
			set;
		}

		[DataMember]
		public double Torque
		{
			get;
			set;
		}

		[DataMember]
		public int Direction
		{
			get;
			set;
		}

		[DataMember]
		public double? TorqueAverage
		{
			get;
			set;
		}

        [DataMember]
        public int WarmUpDone
        {
            get;
            set;
        }

		/// <summary>
		/// An object of a different runtime type, even a subclass, is never equal. Doubles compare
		/// with Equals, so NaN matches NaN, and two null averages match.
		/// </summary>
		public override bool Equals(object obj)
		{
			if(obj == null || GetType() != obj.GetType())
			{
				return false;
			}
			SearchItem other = (SearchItem)obj;

			if(PositionY1 != other.PositionY1) { return false; }
			if(Torque.Equals(other.Torque) == false) { return false; }
			if(TorqueY1.Equals(other.TorqueY1) == false) { return false; }
			if(TorqueY2.Equals(other.TorqueY2) == false) { return false; }
			if(Direction != other.Direction) { return false; }
			if(TorqueAverage.Equals(other.TorqueAverage) == false) { return false; }
			if(WarmUpDone != other.WarmUpDone) { return false; }

			return true;
		}

		/// <summary>
		/// A constant hash stays consistent with Equals, since equal items must share a hash, but
		/// every item falls into the same hash bucket.
		/// </summary>
		public override int GetHashCode()
		{
			return 0;
		}
		#endregion
	}
}
