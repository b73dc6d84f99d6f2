/*
 * Turns the blocks held by the BlockEditorManager singleton into display labels through one shared
 * Instance. The constructor fills plain index labels "0", "1", … up to BlockCount, UpdateBlocks
 * rebuilds the list from Params.Blocks with each block's type, and NextBlocks builds the label for
 * the block after a given index.
 */
using BlockEditor2.Model;
using System.Collections.Generic;

namespace BlockEditor2.ViewModel
{
    public class BlockItemsSelections
    {
        public List<string> Blocks { get; private set; }
                    = new List<string>();

        private BlockItemsSelections()
        {
            for (int i = 0; i < BlockEditorManager.Instance.BlockCount; i++)
            {
                Blocks.Add(i.ToString());
            }
        }

        public void UpdateBlocks()
        {
            Blocks.Clear();
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            int cnt = 0;            
            foreach(var b in blocks)
            {
                var item = new BlockItem(b);
                // The counter gives each block's position, so the third block yields "2 : "
                // followed by its TypeString, with no brackets unlike NextBlocks.
                Blocks.Add(cnt.ToString()+ " : "+ item.TypeString);

                cnt++;
            }
        }
        /// <summary>
        /// Label for the block after now, e.g. now 2 gives "3 : [type]", where the type is read
        /// from blocks[now + 1]; the last index gives "End".
        /// </summary>
        public string NextBlocks(int now)
        {
            // The end test uses BlockCount, while the lookup below indexes Params.Blocks.
            if(now== BlockEditorManager.Instance.BlockCount-1)
            {
                return "End";
            }

            var blocks = BlockEditorManager.Instance.Params.Blocks;

            var item = new BlockItem(blocks[now + 1]);

            return (now+1).ToString() + " : ["+ item.TypeString+"]";

        }

        /// <summary>
        /// Built when the type is initialised, so the constructor reads BlockCount at that moment,
        /// not at each UpdateBlocks.
        /// </summary>
        public static BlockItemsSelections Instance { get; }
                                    = new BlockItemsSelections();
    }
}
