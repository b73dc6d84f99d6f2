namespace SampleProject.Model.Entity.IOSetting
{
    /// <summary>
    /// 信号端子配置
    /// </summary>
    public class PinsEntity
    {
        /// <summary>ピン番号</summary>
        public int Pin { get; set; }

        /// <summary>パラメータ名</summary>
        public string ParameterName { get; set; }

        /// <summary>パラメータ番号</summary>
        public int ParameterID { get; set; }

        /// <summary>入力フラグ（ドライバー上は入力だが、コネクタとやり取りするピンの場合 IsInput = true）</summary>
        public bool IsInput { get; set; }
    }
}
