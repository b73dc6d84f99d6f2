/*
 * Captures an undo point. The constructor copies every block's two words and every parameter's
 * Value from a Params, and keeps references to the block and parameter items of the edit. Revert
 * writes the copies back into a Params by position.
 */
using System.Collections.Generic;

namespace BlockEditor2.Model
{
    // Undoマネージャ
    class Command
    {
        private List<Block> blocks;
        private List<Parameter> parameters;
        private ViewModel.BlockItem block;
        private ViewModel.ParameterItem param;
        public Command(Params p, ViewModel.BlockItem item, ViewModel.ParameterItem param)
        {
            // 待避用のリストを用意
            blocks = new List<Block>();
            parameters = new List<Parameter>();

            // データの参照保持
            block = item;
            this.param = param;

            // ブロックのディープコピー
            foreach(Block b in p.Blocks)
            {
                // Only First and Second are copied, so Index stays with the live blocks.
                Block tmp = new Block();
                tmp.First = b.First;
                tmp.Second = b.Second;
                blocks.Add(tmp);
            }
            // パラメータのディープコピー
            foreach (Parameter pa in p.Parameters)
            {
                // Only Value is copied; Config stays unset in the copy and Revert does not touch
                // it.
                Parameter pm = new Parameter();
                pm.Value = pa.Value;
                parameters.Add(pm);
            }


        }

        /// <summary>ブロックアイテム</summary>
        public ViewModel.BlockItem BlockItem => block;
        /// <summary>パラメータアイテム</summary>
        public ViewModel.ParameterItem ParameterItem => param;

        /// <summary>編集を元に戻す</summary>
        /// <param name="p">戻す対象のパラメータ</param>
        public void Revert(Params p)
        {
            // ブロックを退避値に変更
            int i = 0;
            // Copies by position, so p.Blocks and p.Parameters need the order they had when
            // captured and no more entries than were captured.
            foreach(Block b  in p.Blocks)
            {
                b.First = blocks[i].First;
                b.Second = blocks[i].Second;
                ++i;
            }
            // パラメータを退避値に変更
            i = 0;
            foreach(Parameter pa in p.Parameters)
            {
                pa.Value = parameters[i].Value;
                ++i;
            }
        }

    }
}
