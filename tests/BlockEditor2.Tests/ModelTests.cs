/*
 * Tests for BlockEditor2's model. They build Params and Block objects directly, through NewProgram
 * or by refilling BlockEditorManager.Instance.Params.Blocks, and then check block encoding,
 * warning and condition strings, undo snapshots, conversion back to the host's group/word
 * dictionary, pin states, the next-block label and navigation history. Several tests clear and
 * refill the singleton's shared block list, and the warning functions read that list. The assembly
 * attribute below turns off parallel execution so that no two tests rewrite that list at the same
 * time.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BlockEditor2.Model;
using BlockEditor2.ViewModel;
using BlockEditor2.ViewModel.Pages;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BlockEditor2.Tests
{
    /// <summary>
    /// The editor's model as the main program fills it. BlockEditorManager holds the WPF window,
    /// which Mono can't load, so the tests build Params themselves.
    /// </summary>
    public class ModelTests
    {
        /// <summary>A program as DicToBlocks/DicToParamaters leave it, built without the manager.</summary>
        private static Params NewProgram(params uint[] firstWords)
        {
            // Each first word becomes one Block whose Index is its position in the array, so
            // NewProgram(0x01000000) gives a single block with index 0 and code 0x01.
            var p = new Params();
            for (int i = 0; i < firstWords.Length; i++)
            {
                p.Blocks.Add(new Block { First = firstWords[i], Index = i });
            }
            return p;
        }

        [Fact]
        public void ClearAsSetsTheCodeAndEachTypesFixedFlagsAndKeepsOtherBits()
        {
            // First 0xAB and Second 0x12345678 give known bits, so the asserts can tell which
            // fields ClearAs rewrites: after Block01h the code is 0x01, Arg5_H is 1, Arg5_L and
            // Arg7 are 0, and Arg6 still reads 0xAB.
            var b = new Block { First = 0x000000AB, Second = 0x12345678 };
            b.ClearAs(BlockItem.BlockFunctionTypes.Block01h);
            Assert.Equal(0x01, b.Code);
            Assert.Equal(1, b.Arg5_H);
            Assert.Equal(0, b.Arg5_L);
            Assert.Equal(0u, b.Arg7);
            Assert.Equal(0xAB, b.Arg6);

            // Switching the same block to Block62h sets Arg5_H back to 0, so the fixed flag
            // follows the new type instead of staying from the previous one.
            b.ClearAs(BlockItem.BlockFunctionTypes.Block62h);
            Assert.Equal(0x62, b.Code);
            Assert.Equal(0, b.Arg5_H);

            // Empty zeroes both words. BlockUnsupported must make ClearAs throw exactly
            // System.Exception, because Assert.Throws does not accept subclasses.
            b.ClearAs(BlockItem.BlockFunctionTypes.Empty);
            Assert.Equal(0u, b.First);
            Assert.Equal(0u, b.Second);

            Assert.Throws<Exception>(() => b.ClearAs(BlockItem.BlockFunctionTypes.BlockUnsupported));
        }

        [Fact]
        public void AnAreaBlockMayJumpToAConditionalJumpOfAnyOperator()
        {
            // Writes into the singleton's list, which the warning function reads. Block 0 has code
            // 0x70 and points through Arg7_Byte2 = 1 at block 1, whose code byte is 0x0B. An empty
            // string means the jump is accepted.
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            blocks.Clear();
            blocks.Add(new Block { First = 0x70000000, Index = 0 });
            blocks.Add(new Block { First = 0x0B000000, Index = 1 });
            var area = new BlockItem(blocks[0]);
            area.Block.Arg7_Byte2 = 1;

            Assert.Equal(string.Empty, BlockSetting70h.GetJumpWarningString(area));
        }

        [Fact]
        public void StoredIndicesOutsideTheBlockListGiveAWarningOrAnInvalidName()
        {
            // Fills all BlockCount slots with empty blocks and refreshes the shared selection
            // lists from them before any warning is asked for.
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            blocks.Clear();
            for (int i = 0; i < BlockEditorManager.Instance.BlockCount; i++)
            {
                blocks.Add(new Block { Index = i });
            }
            BlockItemsSelections.Instance.UpdateBlocks();

            // a jump target past the 256 blocks, as the 10-bit field of stored data can hold
            foreach (uint code in new uint[] { 0x71, 0x09, 0x0A })
            {
                // For codes 0x71, 0x09 and 0x0A in turn, block 1 gets that code in its top byte
                // and a stored target of 300 in Arg2_4. Each code's own warning function must
                // return the same invalid-jump message.
                blocks[1].First = code << 24;
                blocks[1].Arg2_4 = 300;
                var jump = new BlockItem(blocks[1]);
                string warning = code == 0x71 ? BlockSetting71h.GetJumpWarningString(jump)
                    : code == 0x09 ? BlockSetting09h.GetWarningString(jump) : BlockSetting0Ah.GetWarningString(jump);
                Assert.Equal(Properties.Resources.MsgErrorJumpBlockInvalid, warning);
            }

            // watch count 0 from block 0: the last watched index is -1
            var watch = new BlockItem(new Block { First = 0x72000000 });
            // The watch block has code 0x72 and every other field zero. All four condition-string
            // functions must print index -1 with the invalid name rather than throw.
            foreach (var condition in new Func<BlockItem, string>[] { BlockSetting71h.GetConditionString,
                BlockSetting72h.GetConditionString, BlockSetting75h.GetConditionString, BlockSetting76h.GetConditionString })
            {
                Assert.Contains("-1 : " + Properties.Resources.BlockItemNameInvalid, condition(watch));
            }
        }

        [Fact]
        public void ASignalConditionGetsTheNotEqualOperatorAndStaysAConditionalJump()
        {
            // Code 0x0A with Arg1 set to the input-signal target. The test casts the code byte
            // itself to CompareOperators, so after UpdateBlockItem the operator and the item's
            // type (Block0Dh) are read from the same byte.
            var item = new BlockItem(new Block { First = 0x0A000000 });
            item.Block.Arg1 = (byte)CompareTargets.InputSignal;

            new BlockSetting0Ah().UpdateBlockItem(item);

            Assert.Equal(CompareOperators.NotEqualTo, (CompareOperators)item.Block.Code);
            Assert.Equal(BlockItem.BlockFunctionTypes.Block0Dh, item.Type);
        }

        [Fact]
        public void UndoCommandRestoresBlocksAndParameters()
        {
            // Each Command holds the program as it was when constructed. undo is taken with code
            // 0x01 and value 500, and redo after ClearAs(Block07h) and value 1. Revert puts that
            // snapshot back, which the test checks through both the Parameters list and
            // GetParameterValue(60, 0).
            var p = NewProgram(0x01000000);
            var config = new ParametersConfig { Assort = 60, No = 0, ParameterType = ParametersConfig.ValueTypes.Numeric };
            p.Parameters.Add(new Parameter { Config = config, Value = 500 });

            var undo = new Command(p, new BlockItem(p.Blocks[0]), null);
            p.Blocks[0].ClearAs(BlockItem.BlockFunctionTypes.Block07h);
            p.Parameters[0].Value = 1;
            var redo = new Command(p, null, null);

            undo.Revert(p);
            Assert.Equal(0x01, p.Blocks[0].Code);
            Assert.Equal(500, p.Parameters[0].Value);
            Assert.Equal(500, p.GetParameterValue(60, 0));
            redo.Revert(p);
            Assert.Equal(0x07, p.Blocks[0].Code);
            Assert.Equal(1, p.Parameters[0].Value);
        }

        [Fact]
        public void BlocksAndParametersGoBackToTheHostsAddresses()
        {
            // Block 70 falls in group 57, so a group holds 64 blocks of two words each. Group 56
            // therefore holds blocks 0 to 63, and ContainsParameter(56, 0) is block 0's first
            // word.
            var blocks = new uint[71];
            blocks[70] = 0x09000005;
            var p = NewProgram(blocks);
            p.Blocks[70].Second = 0xFFFFFFFF;
            var config = new ParametersConfig { Assort = 60, No = 0x40, ParameterType = ParametersConfig.ValueTypes.Selection };
            p.Parameters.Add(new Parameter { Config = config, Value = 1 });
            p.SetValue(3, 39, 128);

            // Both conversions must run before the asserts, which read the dictionary and not
            // Blocks or Parameters.
            p.BlocksToDic();
            p.ParamatersToDic();

            // block 70 is the 7th block of group 57: words 12 and 13
            Assert.Equal(0x09000005, p.GetValue(57, 12));
            // GetValue returns the stored word as a signed number, so the all-ones Second reads
            // back as -1.
            Assert.Equal(-1, p.GetValue(57, 13));
            Assert.Equal(1, p.GetValue(60, 0x40));
            Assert.Equal(128, p.GetValue(3, 39));
            Assert.True(p.ContainsParameter(56, 0));
            Assert.False(p.ContainsParameter(1, 1));
            // Group 1, word 1 is never written: ContainsParameter gives false for it and GetValue
            // gives 0.
            Assert.Equal(0, p.GetValue(1, 1));
        }

        [Fact]
        public void PinStateReadsEachPinsMaskFromItsOwnWord()
        {
            // Input pins are tested against SignalInData (0x2) and the output pin against
            // SignalOutData (0x1). DigitalIn mask 0x1 finds 0x2 clear, mask 0x2 finds it set, and
            // DigitalOut mask 0x1 finds 0x1 set, giving false, true, true. Reading one word for
            // all three pins would give false, true, false.
            var data = new MonitorData
            {
                SignalInData = 0x2,
                SignalOutData = 0x1,
                PinsConfigs = new List<PinsConfig>
                {
                    new PinsConfig { Type = PinsConfig.PinTypes.DigitalIn, Mask = 0x1 },
                    new PinsConfig { Type = PinsConfig.PinTypes.DigitalIn, Mask = 0x2 },
                    new PinsConfig { Type = PinsConfig.PinTypes.DigitalOut, Mask = 0x1 },
                },
            };
            Assert.Equal(new[] { false, true, true }, data.GetPinState());
        }

        [Fact]
        public void TheNextBlockLabelNamesTheTypeOfTheFollowingBlock()
        {
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            blocks.Clear();
            for (int i = 0; i < BlockEditorManager.Instance.BlockCount; i++)
            {
                blocks.Add(new Block { Index = i });
            }
            blocks[0].First = 0x0A000000;
            blocks[1].First = 0x01000000;

            // Block 0 has code 0x0A and block 1 has code 0x01. Block 0's NextBlock must be "1 : ["
            // plus block 1's TypeString plus "]", taken from the next entry in the shared list.
            Assert.Equal("1 : [" + new BlockItem(blocks[1]).TypeString + "]", new BlockItem(blocks[0]).NextBlock);
        }

        [Fact]
        public void NavigationGoesBackAndForwardOverVisitedBlocks()
        {
            // Visits 3 then 8, so Prev returns 3. Setting 3 again, the block Prev reached, keeps 8
            // available for Next. A new visit to 5 after 8 leaves nothing ahead.
            var nav = new NavigationManager();
            nav.SetNo(3);
            nav.SetNo(8);
            Assert.Equal(3, nav.Prev());
            nav.SetNo(3);
            Assert.True(nav.IsEnabledNext());
            Assert.Equal(8, nav.Next());
            nav.SetNo(8);
            nav.SetNo(5);
            Assert.False(nav.IsEnabledNext());
        }
    }
}
