using SampleProject.Drivers;
using System.Collections.Generic;
using SampleProject.Types.Enums;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// ドライバクラス  モータ用の継承 A6のサーボクラス
    /// </summary>
    public class A6Motor : Motor
    {
        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public A6Motor(ICom com, List<Parameter> parameters) : base(com, parameters)
        {
        }
        #endregion
    }
}
