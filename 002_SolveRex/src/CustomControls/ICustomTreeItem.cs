namespace SolveRex.CustomControls
{
    /// <summary>
    /// ツリービューのアイテムで使用すると利用できる機能を追加するインターフェース
    /// </summary>
    public interface ICustomTreeItem
    {
        /// <summary>
        /// ツリー用キー
        /// </summary>
        int Key { get; }
    }
}
