/*
 * Holds all parameter values in one dictionary keyed by address assort * 256 + no, and converts
 * between that dictionary and two typed views. DicToParamaters and DicToBlocks rebuild the
 * Parameters and Blocks lists from the dictionary, while ParamatersToDic and BlocksToDic write
 * edits back. The dictionary must therefore be filled before the first pair runs, and the second
 * pair must run before it is read again. Addresses stay distinct only while no is below 256.
 */
using System;
using System.Collections.Generic;

namespace BlockEditor2.Model
{
    public class Params
    {
        public Params()
        {
            ParamsDic = new Dictionary<int, int>();
        }

        /// <summary>
        /// パラメータがアドレスをキーにして管理されている
        /// </summary>
        public Dictionary<int, int> ParamsDic { get; private set; }

        internal List<Block> Blocks { get; private set; } = new List<Block>();

        internal List<Parameter> Parameters { get; private set; } = new List<Parameter>();

        /// <summary>
        /// DB群番号とDB番号のペアがデータ内に含まれているか確認
        /// </summary>
        /// <param name="assort">DB群番号</param>
        /// <param name="no">DB番号</param>
        /// <returns></returns>
        public bool ContainsParameter(int assort, int no)
        {
            // For example, assort 56, no 3 gives 56 * 256 + 3 = 14339. Assort 0, no 256 would give
            // the same key as assort 1, no 0.
            var addr = assort * 256 + no;
            return ParamsDic.ContainsKey(addr);
        }

        /// <summary>
        /// DB群番号とDB番号を指定してデータから値を取得
        /// </summary>
        /// <param name="assort">DB群番号</param>
        /// <param name="no">DB番号</param>
        /// <returns>指定したDB群番号とDB番号の値</returns>
        public int GetValue(int assort, int no)
        {
            try
            {
                var addr = assort * 256 + no;
                return ParamsDic[addr];
            }
            catch (Exception ex)
            {
                // A missing address throws KeyNotFoundException, which is written to the console
                // and turned into 0. A missing entry therefore reads the same as a stored 0;
                // ContainsParameter tells them apart.
                Console.Write(ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// DB群番号とDB番号と値を指定してデータにパラメータをセット
        /// </summary>
        /// <param name="assort">DB群番号</param>
        /// <param name="no">DB番号</param>
        /// <param name="value">セットする値</param>
        public void SetValue(int assort, int no, int value)
        {
            var addr = assort * 256 + no;
            if (ParamsDic.ContainsKey(addr))
            {
                ParamsDic[addr] = value;
            }
            else
            {
                ParamsDic.Add(addr, value);
            }
        }

        /// <summary>
        /// Searches the Parameters list built by DicToParamaters, not the dictionary, so it
        /// reflects edits not yet written back. It returns 0 if no config matches.
        /// </summary>
        public int GetParameterValue(int assort, int no)
        {
            foreach (var param in Parameters)
            {
                if (param.Config.Assort == assort && param.Config.No == no)
                {
                    return param.Value;
                }
            }

            return 0;
        }

        public enum WriteTypes
        {
            RAM,
            EEPROM,
            EEP = EEPROM,
        }

        internal void DicToParamaters()
        {
            Parameters.Clear();

            // Creates one Parameter per config, in config order; addresses absent from the
            // dictionary start at 0 through GetValue.
            var configs = BlockEditorManager.Instance.ParametersConfigs;
            foreach (var config in configs)
            {
                var param = new Parameter();
                param.Value = GetValue(config.Assort, config.No);
                param.Config = config;
                Parameters.Add(param);
            }
        }

        internal void ParamatersToDic()
        {
            foreach (var p in Parameters)
            {
                var key = p.Config.Assort * 256 + p.Config.No;
                // The indexer adds or overwrites; dictionary entries without a matching Parameter
                // are left untouched.
                ParamsDic[key] = p.Value;
            }
        }

        internal void DicToBlocks()
        {
            Blocks.Clear();

            var count = BlockEditorManager.Instance.BlockCount;
            for (int i = 0; i < count; i++)
            {
                // Each block takes two consecutive numbers, with 64 blocks per group starting at
                // group 56. For i = 65 the result is assort 57, no 1, and numbers 2 and 3, i.e.
                // keys 14594 and 14595. Numbers stay within 0 to 127, so blocks never spill into
                // the next group.
                var assort = i / 64 + 56;
                var no = (i % 64);
                // In an unchecked context the int-to-uint cast keeps the bit pattern, so a stored
                // -1 becomes 4294967295; BlocksToDic casts it back to -1.
                var b = new Block(){
                    First = (uint)GetValue(assort, no * 2),
                    Second = (uint)GetValue(assort, no *2 + 1),
                    Index = i,
                };
                Blocks.Add(b);
            }
        }

        internal void BlocksToDic()
        {
            var index = 0;
            foreach (var b in Blocks)
            {
                // Position in the list, not Block.Index, decides the address, so the list order
                // must match the layout DicToBlocks produced.
                var assort = index / 64 + 56;
                var no = (index % 64);
                var key = assort * 256 + no * 2;
                ParamsDic[key] = (int)b.First;
                ParamsDic[key + 1] = (int)b.Second;
                index++;
            }
        }
    }
}
