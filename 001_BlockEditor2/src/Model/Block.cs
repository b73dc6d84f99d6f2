/*
 * Holds one block as two 32-bit words, First and Second, and exposes named bit fields of them as
 * properties. Each getter shifts its word right and masks the field. Each setter masks the input
 * to the field width, shifts it into place, clears only that field's bits in the word and ORs the
 * two, so all other bits survive. Several fields overlap, such as Arg2_4 covering the bits of
 * Arg2, Arg3 and Arg4, so writing one changes the others. ClearAs uses these setters to write a
 * type's code byte and reset that type's fields to fixed starting values.
 */
using System;
using BlockEditor2.ViewModel;
using System.Linq;

namespace BlockEditor2.Model
{
    /// <summary>
    /// Bit map of First, high to low: Code 31–24, Arg1 23–20, Arg2 19–16, Arg3 15–12, Arg4 11–10,
    /// Arg5 9–8, Arg6 7–0, with Arg2_4 spanning 19–10. Second is Arg7, which is split into bytes
    /// and single-bit groups.
    /// </summary>
    public class Block
    {
        /// <summary>
        /// Upper word holding the code byte and the fields Arg1 to Arg6. Setting it directly
        /// bypasses the 0xFF check in the Code setter.
        /// </summary>
        public UInt32 First { get; set; }
        /// <summary>
        /// Lower word, read and written whole through Arg7 or in parts through the Arg7_
        /// properties.
        /// </summary>
        public UInt32 Second { get; set; }

        /// <summary>
        /// Kept outside First and Second, so no field setter changes it, and Command's snapshot
        /// copies only the two words.
        /// </summary>
        public int Index { get; set; }

        public byte Code
        {
            get
            {
                // Bits 31–24; for example, First = 0x05100300 gives 0x05.
                return Convert.ToByte((First >> 24) & 0xFF);
            }
            set
            {
                // Writing 0xFF returns without touching First, so the previous code stays.
                // ForceUpdateCode writes any byte, including 0xFF.
                if (value == 0xFF) return;
                // The value is converted before the shift, so the shift by 24 happens on an
                // unsigned 32-bit value; the low 24 bits of First are kept.
                First = (Convert.ToUInt32(value & 0xFF) << 24) | (First & 0x00FFFFFF);
            }
        }
        /// <summary>
        /// Four bits, 23–20, the union of Arg1_H and Arg1_L.
        /// </summary>
        public byte Arg1
        {
            get
            {
                return Convert.ToByte((First >> 20) & 0x0F);
            }
            set
            {
                // Only the low four bits of value are kept, so setting 0x12 stores 2. With First =
                // 0xFFFFFFFF, setting 5 gives 0x00500000 | 0xFF0FFFFF = 0xFF5FFFFF.
                First = Convert.ToUInt32((value & 0x0F) << 20) | (First & 0xFF0FFFFF);
            }
        }
        /// <summary>
        /// Upper two bits of Arg1 (bits 23–22); Arg1 = 0b1011 reads as Arg1_H = 2 and Arg1_L = 3.
        /// </summary>
        public byte Arg1_H
        {
            get
            {
                return Convert.ToByte((First >> 22) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 22) | (First & 0xFF3FFFFF);
            }
        }
        /// <summary>
        /// Lower two bits of Arg1, bits 21–20.
        /// </summary>
        public byte Arg1_L
        {
            get
            {
                return Convert.ToByte((First >> 20) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 20) | (First & 0xFFCFFFFF);
            }
        }
        /// <summary>
        /// Bits 19–16, split into Arg2_H (19–18) and Arg2_L (17–16) in the same way as Arg1.
        /// </summary>
        public byte Arg2
        {
            get
            {
                return Convert.ToByte((First >> 16) & 0x0F);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x0F) << 16) | (First & 0xFFF0FFFF);
            }
        }
        public byte Arg2_H
        {
            get
            {
                return Convert.ToByte((First >> 18) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 18) | (First & 0xFFF3FFFF);
            }
        }
        public byte Arg2_L
        {
            get
            {
                return Convert.ToByte((First >> 16) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 16) | (First & 0xFFFCFFFF);
            }
        }
        /// <summary>
        /// Ten bits, 19–10, read as one number that shares bits with Arg2, Arg3 and Arg4. Values
        /// above 0x3FF are cut to their low ten bits, so 0x401 stores 1, and setting it rewrites
        /// all three of those fields.
        /// </summary>
        public UInt16 Arg2_4
        {
            get
            {
                return Convert.ToUInt16((First >> 10) & 0x03FF);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03FF) << 10) | (First & 0xFFF003FF);
            }
        }
        /// <summary>
        /// Bits 15–12, with Arg3_H (15–14) and Arg3_L (13–12) as its halves.
        /// </summary>
        public byte Arg3
        {
            get
            {
                return Convert.ToByte((First >> 12) & 0x0F);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x0F) << 12) | (First & 0xFFFF0FFF);
            }
        }
        public byte Arg3_H
        {
            get
            {
                return Convert.ToByte((First >> 14) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 14) | (First & 0xFFFF3FFF);
            }
        }
        public byte Arg3_L
        {
            get
            {
                return Convert.ToByte((First >> 12) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 12) | (First & 0xFFFFCFFF);
            }
        }
        /// <summary>
        /// Two bits, 11–10, the same bits as the lowest two of Arg2_4.
        /// </summary>
        public byte Arg4
        {
            get
            {
                return Convert.ToByte((First >> 10) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 10) | (First & 0xFFFFF3FF);
            }
        }
        /// <summary>
        /// Bits 9–8. Arg5_H is bit 9 and Arg5_L is bit 8, so Arg5 = 3 means both are 1.
        /// </summary>
        public byte Arg5
        {
            get
            {
                return Convert.ToByte((First >> 8) & 0x03);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x03) << 8) | (First & 0xFFFFFCFF);
            }
        }
        /// <summary>
        /// Single bit 9. Only bit 0 of the value is stored, so setting 2 stores 0; Arg5_L below
        /// works the same way on bit 8.
        /// </summary>
        public byte Arg5_H
        {
            get
            {
                return Convert.ToByte((First >> 9) & 0x01);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x01) << 9) | (First & 0xFFFFFDFF);
            }
        }
        public byte Arg5_L
        {
            get
            {
                return Convert.ToByte((First >> 8) & 0x01);
            }
            set
            {
                First = Convert.ToUInt32((value & 0x01) << 8) | (First & 0xFFFFFEFF);
            }
        }
        /// <summary>
        /// Lowest byte of First, bits 7–0; the shift by 0 leaves it in place.
        /// </summary>
        public byte Arg6
        {
            get
            {
                return Convert.ToByte((First >> 0) & 0xFF);
            }
            set
            {
                First = Convert.ToUInt32((value & 0xFF) << 0) | (First & 0xFFFFFF00);
            }
        }
        /// <summary>
        /// Same storage as Second, so writing it replaces every Arg7_ sub-field at once.
        /// </summary>
        public UInt32 Arg7
        {
            get
            {
                return Second;
            }
            set
            {
                Second = value;
            }
        }
        /// <summary>
        /// Byte 0 of Second, bits 7–0. Arg7_Byte1 to Arg7_Byte3 follow at bits 15–8, 23–16 and
        /// 31–24.
        /// </summary>
        public byte Arg7_Byte0
        {
            get
            {
                return Convert.ToByte((Second >> 0) & 0xFF);
            }
            set
            {
                Second = Convert.ToUInt32((value & 0xFF) << 0) | (Second & 0xFFFFFF00);
            }
        }
        public byte Arg7_Byte1
        {
            get
            {
                return Convert.ToByte((Second >> 8) & 0xFF);
            }
            set
            {
                Second = Convert.ToUInt32((value & 0xFF) << 8) | (Second & 0xFFFF00FF);
            }
        }
        public byte Arg7_Byte2
        {
            get
            {
                return Convert.ToByte((Second >> 16) & 0xFF);
            }
            set
            {
                Second = Convert.ToUInt32((value & 0xFF) << 16) | (Second & 0xFF00FFFF);
            }
        }
        public byte Arg7_Byte3
        {
            get
            {
                return Convert.ToByte((Second >> 24) & 0xFF);
            }
            set
            {
                // Converted before shifting, as in the Code setter, so the value lands in bits
                // 31–24 of an unsigned word.
                Second = (Convert.ToUInt32(value & 0xFF) << 24) | (Second & 0x00FFFFFF);
            }
        }
        /// <summary>
        /// Bits 25–24 of Second, the low two bits of Arg7_Byte3.
        /// </summary>
        public byte Arg7_Byte3_Bit1_0
        {
            get
            {
                return Convert.ToByte((Second >> 24) & 0x03);
            }
            set
            {
                Second = Convert.ToUInt32((value & 0x03) << 24) | (Second & 0xFCFFFFFF);
            }
        }
        /// <summary>
        /// Bits 27–26 of Second, the two bits of Arg7_Byte3 directly above Arg7_Byte3_Bit1_0.
        /// </summary>
        public byte Arg7_Byte3_Bit3_2
        {
            get
            {
                return Convert.ToByte((Second >> 26) & 0x03);
            }
            set
            {
                Second = Convert.ToUInt32((value & 0x03) << 26) | (Second & 0xF3FFFFFF);
            }
        }
        /// <summary>
        /// This and the following paired properties each cover bit n of byte 0 and bit n of byte 2
        /// together. The later ones cover byte 1 and byte 3 instead. The pair is moved down so it
        /// appears at bits 0 and 16 of the result.
        /// </summary>
        public UInt32 Arg7_Byte0_Bit0_and_Byte2_Bit0
        {
            get
            {
                // No shift is needed for bit 0. With Second = 0x00010000 the result is 0x00010000,
                // meaning only the byte 2 bit is set.
                return Second & 0x00010001;
            }
            set
            {
                // Only bits 0 and 16 of value are used and any other bits are dropped. The two
                // target bits of Second are cleared before the OR.
                Second = ((value & 0x00010001) << 0) | (Second & 0xFFFEFFFE);
            }
        }
        public UInt32 Arg7_Byte0_Bit1_and_Byte2_Bit1
        {
            get
            {
                return (Second >> 1) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 1) | (Second & 0xFFFDFFFD);
            }
        }

        public UInt32 Arg7_Byte0_Bit2_and_Byte2_Bit2
        {
            get
            {
                // Example: Second = 0x00050004 shifted right by 2 is 0x00014001, which masks to
                // 0x00010001, so bit 2 of byte 0 and bit 2 of byte 2 are both set.
                return (Second >> 2) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 2) | (Second & 0xFFFBFFFB);
            }
        }
        public UInt32 Arg7_Byte0_Bit3_and_Byte2_Bit3
        {
            get
            {
                return (Second >> 3) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 3) | (Second & 0xFFF7FFF7);
            }
        }
        public UInt32 Arg7_Byte0_Bit4_and_Byte2_Bit4
        {
            get
            {
                return (Second >> 4) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 4) | (Second & 0xFFEFFFEF);
            }
        }
        public UInt32 Arg7_Byte0_Bit5_and_Byte2_Bit5
        {
            get
            {
                return (Second >> 5) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 5) | (Second & 0xFFDFFFDF);
            }
        }
        public UInt32 Arg7_Byte0_Bit6_and_Byte2_Bit6
        {
            get
            {
                return (Second >> 6) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 6) | (Second & 0xFFBFFFBF);
            }
        }
        public UInt32 Arg7_Byte0_Bit7_and_Byte2_Bit7
        {
            get
            {
                return (Second >> 7) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 7) | (Second & 0xFF7FFF7F);
            }
        }

        /// <summary>
        /// From here on the pairs use byte 1 and byte 3. Bit n of byte 1 is bit n+8 of Second and
        /// bit n of byte 3 is bit n+24, so the shift is n+8 in both directions.
        /// </summary>
        public UInt32 Arg7_Byte1_Bit0_and_Byte3_Bit0 
        {
            get
            {
                return (Second >> 8) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 8) | (Second & 0xFEFFFEFF);
            }
        }

        public UInt32 Arg7_Byte1_Bit1_and_Byte3_Bit1
        {
            get
            {
                return (Second >> 9) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 9) | (Second & 0xFDFFFDFF);
            }
        }
        public UInt32 Arg7_Byte1_Bit2_and_ByUte3_Bit2
        {
            get
            {
                return (Second >> 10) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 10) | (Second & 0xFBFFFBFF);
            }
        }
        public UInt32 Arg7_Byte1_Bit3_and_Byte3_Bit3
        {
            get
            {
                return (Second >> 11) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 11) | (Second & 0xF7FFF7FF);
            }
        }
        public UInt32 Arg7_Byte1_Bit4_and_Byte3_Bit4
        {
            get
            {
                return (Second >> 12) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 12) | (Second & 0xEFFFEFFF);
            }
        }
        public UInt32 Arg7_Byte1_Bit5_and_Byte3_Bit5
        {
            get
            {
                return (Second >> 13) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 13) | (Second & 0xDFFFDFFF);
            }
        }
        public UInt32 Arg7_Byte1_Bit6_and_Byte3_Bit6
        {
            get
            {
                return (Second >> 14) & 0x00010001;
            }
            set
            {
                Second = ((value & 0x00010001) << 14) | (Second & 0xBFFFBFFF);
            }
        }
        public UInt32 Arg7_Byte1_Bit7_and_Byte3_Bit7
        {
            get
            {
                return (Second >> 15) & 0x00010001;
            }
            set
            {
                // The mask 0x7FFF7FFF clears bits 31 and 15, the top bits of byte 3 and byte 1.
                Second = ((value & 0x00010001) << 15) | (Second & 0x7FFF7FFF);
            }
        }

        /// <summary>
        /// Returns true only for CommandPressure, ActualPressure and PressureFollowingError. The
        /// array is built on each call and searched with LINQ Contains.
        /// </summary>
        public static bool IsCompareTargetPressureType(CompareTargets blockArg1)
        {
            CompareTargets[] pressures = new CompareTargets[]
            {
                CompareTargets.CommandPressure,
                CompareTargets.ActualPressure,
                CompareTargets.PressureFollowingError
            };
            return pressures.Contains(blockArg1);
        }

        /// <summary>
        /// Writes the code byte unconditionally, including 0xFF, which the Code setter ignores; the
        /// lower 24 bits of First are kept.
        /// </summary>
        public void ForceUpdateCode(byte code)
        {
            First = (Convert.ToUInt32(code & 0xFF) << 24) | (First & 0x00FFFFFF);
        }

        /// <summary>
        /// Writes the code for the given type and resets that type's fields to fixed values. Fields
        /// a case does not name keep whatever bits they had, and Second changes only in cases that
        /// set Arg7 or its parts.
        /// </summary>
        public void ClearAs(BlockItem.BlockFunctionTypes type)
        {
            // 入力なし
            switch (type)
            {
                // Empty is the only case that zeroes both whole words.
                case BlockItem.BlockFunctionTypes.Empty:
                    First = 0;
                    Second = 0;
                    break;
                // Arg7 = 0 clears all of Second, and Arg1, Arg2 and Arg3 clear bits 23–12, leaving
                // Arg4 and Arg6 as they were.
                case BlockItem.BlockFunctionTypes.Block01h:
                    Code = 0x01;
                    Arg5_L = 0;
                    Arg7 = 0;
                    Arg1 = 0;
                    Arg2 = 0;
                    Arg3 = 0;
                    Arg5_H = 1; // Block01hは前提条件 必ず"1"
                    break;
                case BlockItem.BlockFunctionTypes.Block02h:
                    Code = 0x02;
                    Arg5_L = 0;
                    Arg7 = 0;
                    Arg1 = 0;
                    Arg2 = 0;
                    Arg3 = 0;
                    Arg5_H = 1;
                    break;
                // Unlike Block01h and Block02h, this case leaves Second unchanged and clears Arg4
                // instead.
                case BlockItem.BlockFunctionTypes.Block03h:
                    Code = 0x03;
                    Arg5_L = 0;
                    Arg4 = 0;
                    Arg1 = 0;
                    Arg2 = 0;
                    Arg3 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block04h:
                    Code = 0x04;
                    Arg5_L = 1; // Block04hは前提条件 必ず"1"
                    Arg1 = 2;
                    Arg4 = 0;
                    Arg5_H = 1;
                    break;
                // Worked case from First = 0: Code 0x05 gives 0x05000000, Arg1 = 1 adds
                // 0x00100000, and Arg5_L plus Arg5_H add 0x300, for a total of 0x05100300.
                case BlockItem.BlockFunctionTypes.Block05h:
                    Code = 0x05;
                    Arg5_L = 1; // Block05hは前提条件 必ず"1"
                    Arg1 = 1;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block06h:
                    Code = 0x06;
                    Arg5_L = 0;
                    Arg1 = 0;
                    Arg4 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block07h:
                    Code = 0x07;
                    Arg5_L = 0;
                    Arg7 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block08h:
                    Code = 0x08;
                    Arg5_L = 0;
                    Arg1_L = 0;
                    Arg1_H = 0;
                    Arg2_L = 0;
                    Arg2_H = 0;
                    Arg3_L = 0;
                    Arg3_H = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block09h:
                    Code = 0x09;
                    Arg5_L = 0;
                    // Arg2_4 = 0 clears bits 19–10, which covers Arg2, Arg3 and Arg4 in one step.
                    Arg2_4 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block0Ah:
                    Arg5_L = 0;
                    Arg1 = 0;
                    // The code is written after Arg1 here, but the fields do not overlap, so the
                    // order does not change the result.
                    Code = 0x0A;
                    Arg2_4 = 0;
                    Arg5_H = 1;
                    break;

                // ブロックジャンプ有り
                case BlockItem.BlockFunctionTypes.Block60h:
                    Code = 0x60;
                    Arg5_L = 0;
                    Arg7 = 0;
                    Arg2 = 0;
                    Arg3 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block61h:
                    Code = 0x61;
                    Arg5_L = 0;
                    Arg1 = 0;
                    Arg5_H = 1;
                    break;
                // Only the code and bit 9 are written; every other bit of First and all of Second
                // are kept.
                case BlockItem.BlockFunctionTypes.Block62h:
                    Code = 0x62;
                    Arg5_H = 0; // Block62のみ前提条件 必ず"0"
                    break;

                // 追加機能
                case BlockItem.BlockFunctionTypes.Block70h:
                    // Clears only parts of Second: bits 27–26 and bytes 1 and 2. Byte 0 and bits
                    // 25–24 and 31–28 keep their values.
                    Code = 0x70;
                    Arg5_L = 1;
                    Arg6 = 0;
                    Arg1 = 1;
                    Arg7_Byte3_Bit3_2 = 0;
                    Arg7_Byte1 = 0;
                    Arg7_Byte2 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block71h:
                    Code = 0x71;
                    Arg5_L = 0;
                    Arg6 = 0;
                    Arg1 = 1;
                    Arg7_Byte3_Bit1_0 = 0;
                    Arg7_Byte0 = 0;
                    // Clears bits 19–10, covering Arg4 and the Arg2 and Arg3 fields, while Arg1 =
                    // 1 above stays in bits 23–20.
                    Arg2_4 = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block72h:
                    Code = 0x72;
                    Arg6 = 0;
                    Arg1 = 1;
                    Arg7_Byte3_Bit1_0 = 0;
                    Arg7_Byte0 = 0;
                    Arg5_H = 0; // Block72のみ前提条件 必ず"0"
                    Arg5_L = 0;
                    break;
                case BlockItem.BlockFunctionTypes.Block73h:
                    Code = 0x73;
                    Arg1 = 0;
                    Arg2 = 0;
                    Arg5_H = 0; // Block73のみ前提条件 必ず"0"
                    Arg5_L = 0;
                    break;
                case BlockItem.BlockFunctionTypes.Block74h:
                    Code = 0x74;
                    Arg5_L = 0;
                    Arg1_L = 0;
                    Arg1_H = 0;
                    Arg2_L = 0;
                    Arg2_H = 0;
                    Arg3_L = 0;
                    Arg3_H = 0;
                    Arg5_H = 1;
                    break;
                case BlockItem.BlockFunctionTypes.Block75h:
                    Code = 0x75;
                    Arg5_L = 0;
                    Arg6 = 0;
                    Arg1 = 1;
                    Arg2 = 1;
                    Arg7_Byte3_Bit1_0 = 0;
                    Arg7_Byte0 = 0;
                    Arg7_Byte3_Bit3_2 = 0;
                    Arg7_Byte1 = 0;
                    Arg5_H = 1; // Block75は前提条件 必ず"1"
                    break;
                case BlockItem.BlockFunctionTypes.Block76h:
                    Code = 0x76;
                    Arg6 = 0;
                    Arg1 = 1;
                    Arg7_Byte3_Bit1_0 = 0;
                    Arg7_Byte0 = 0;
                    Arg7_Byte3_Bit3_2 = 0;
                    Arg7_Byte1 = 0;
                    Arg5_H = 0; // Block76は前提条件 必ず"0"
                    Arg5_L = 0;
                    break;
                // Any other type, including BlockUnsupported, throws and leaves First and Second
                // unchanged.
                default:
                    throw new Exception($"{nameof(BlockItem.BlockFunctionTypes.BlockUnsupported)}はクリアーできない or 未対応種類");
            }
        }
    }
}
