namespace SampleProject.Model.Entity.Common
{
    /// <summary>
    /// 制御モード情報
    /// </summary>
    public class ControlModeEntity
    {
        /// <summary>ID</summary>
        public int Id { get; set; }

        /// <summary>位置制御モード有効</summary>
        public int IsEnablePosition { get; set; }

        /// <summary>速度制御モード有効</summary>
        public int IsEnableSpeed { get; set; }

        /// <summary>トルク制御モード有効</summary>
        public int IsEnableTorque { get; set; }


    }
}
