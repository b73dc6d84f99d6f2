using SampleProject.Model.ParameterSettings;
using System;
using System.Collections.Generic;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// パラメータの複数更新用のクラス
    /// </summary>
    public class ParameterArgs: EventArgs
    {
        /// <summary>
        /// ロードしたパラメータリスト
        /// </summary>
        public List<Parameter> Parameters { get; set; }
        /// <summary>
        /// パラメータの複数更新用
        /// </summary>
        public ParameterArgs()
        {

        }
    }
}
