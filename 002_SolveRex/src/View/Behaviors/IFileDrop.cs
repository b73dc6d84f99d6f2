using System;
using System.Collections.Generic;

namespace SolveRex.View.Behaviors
{
    /// <summary>
    /// ドラック＆ドロップされたファイルのパスを保持するインターフェースです。
    /// </summary>
    public interface IFileDrop
    {
        /// <summary>
        /// ドラック＆ドロップされてきたファイルのリストを取得
        /// </summary>
        List<String> DragFilesPath { get; }
    }
}
