/*
 * Decides whether a driver command may be sent as a USB BP command by recognising it from the
 * bytes it would put on the wire. CanSendUsbBPCommand picks a path from the command's base type
 * and builds the command buffer. It reads a key from fixed positions in that buffer and looks it
 * up in a static table of per-code check functions; an unknown key means false. For A6 code 0x34
 * the check goes one level deeper and keys on the first five bytes of the data section.
 */
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.WELVAREX7.A7Command;
using System;
using System.Collections.Generic;
using System.IO.Ports;
using SampleProject.Drivers.PANATERM7.A6Command;

namespace SampleProject.Drivers
{
    public class UsbBPCommandHelper
    {
        public static bool CanSendUsbBPCommand(CommandBase command)
        {
            // The A6 test runs first. A command of neither base type, including a plain
            // CommandBase, is rejected.
            if (command is A6CommandBase)
            {
                return CheckA6Command(command);
            }
            else if (command is A7CommandBase)
            {
                return CheckA7Command(command);
            }

            return false;
        }

        /// <summary>
        /// Keys are A6 command codes with their nibbles swapped (see CheckA6Command). Every entry
        /// except 0x34 accepts unconditionally, so for those codes being in the table alone decides
        /// the answer.
        /// </summary>
        static readonly Dictionary<byte, Func<CommandBase, bool>> A6CommandCheckFuncs =
            new Dictionary<byte, Func<CommandBase, bool>>
            {
                { 0x05, (command) => { return true; } },
                { 0x06, (command) => { return true; } },
                { 0x0A, (command) => { return true; } },
                { 0x0B, (command) => { return true; } },
                { 0x0C, (command) => { return true; } },
                { 0x17, (command) => { return true; } },
                { 0x34, CheckGeneralPurpose },
                { 0x70, (command) => { return true; } },
                { 0x71, (command) => { return true; } },
                { 0x72, (command) => { return true; } },
                { 0x74, (command) => { return true; } },
                { 0x75, (command) => { return true; } },
                { 0x77, (command) => { return true; } },
                { 0x79, (command) => { return true; } },
                { 0x7A, (command) => { return true; } },
                { 0x7B, (command) => { return true; } },
                { 0x7D, (command) => { return true; } },
                { 0x9F, (command) => { return true; } },
                { 0xFA, (command) => { return true; } },
                { 0xFC, (command) => { return true; } },
            };

        /// <summary>
        /// Keyed on header bytes 5 and 6 of an A7 buffer. Tuple compares by value, so a freshly
        /// built key matches an entry with the same two bytes. Every entry accepts unconditionally.
        /// </summary>
        static readonly Dictionary<Tuple<byte, byte>, Func<CommandBase, bool>> A7CommandCheckFuncs =
            new Dictionary<Tuple<byte, byte>, Func<CommandBase, bool>>
            {
                { new Tuple<byte, byte>( 0x00, 0x01 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x00, 0x02 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x02, 0x0D ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x02, 0x0F ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x07, 0x07 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x07, 0x08 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x07, 0x0A ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x07, 0x0B ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x08, 0x0C ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x08, 0x0D ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x09, 0x05 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x09, 0x0D ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0x10, 0x00 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0xFE, 0x00 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0xFF, 0x00 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0xFF, 0x01 ),  (command) => { return true; } },
                { new Tuple<byte, byte>( 0xFF, 0x02 ),  (command) => { return true; } },
            };

        /// <summary>
        /// Keyed on data-section bytes 1 to 4 followed by byte 0, in that order. Only these four
        /// combinations pass the 0x34 check.
        /// </summary>
        static readonly Dictionary<Tuple<byte, byte, byte, byte, byte>, Func<bool>> GeneralPurposeCheckFuncs =
            new Dictionary<Tuple<byte, byte, byte, byte, byte>, Func<bool>>
            {
                { new Tuple<byte, byte, byte, byte, byte>( 0x01, 0x00, 0x00, 0x00, 0x04 ),  () => { return true; } },
                { new Tuple<byte, byte, byte, byte, byte>( 0x02, 0x00, 0x00, 0x00, 0x01 ),  () => { return true; } },
                { new Tuple<byte, byte, byte, byte, byte>( 0x02, 0x00, 0x00, 0x00, 0x02 ),  () => { return true; } },
                { new Tuple<byte, byte, byte, byte, byte>( 0x08, 0x00, 0x00, 0x00, 0x01 ),  () => { return true; } }
            };

        static bool CheckA6Command(CommandBase command)
        {
            var rawdata = command.CreateCommandbuffer();
            // A null buffer cannot carry a command code and is rejected; the base
            // CreateCommandbuffer returns null. A buffer shorter than three bytes is rejected for
            // the same reason.
            if (rawdata == null || rawdata.Length < 3)
            {
                return false;
            }
            var cmdcode = rawdata[2];
            // Swaps the two nibbles of byte 2 to form the table key. For example, a code byte of
            // 0x43 gives key 0x34, and 0x50 gives 0x05.
            var key = (byte)((cmdcode & 0x0f) << 4 | (cmdcode & 0xf0) >> 4);
            if (!A6CommandCheckFuncs.TryGetValue(key, out var checkFunc))
            {
                return false;
            }

            return checkFunc(command);
        }

        static bool CheckA7Command(CommandBase command)
        {
            var rawdata = command.CreateCommandbuffer();
            // The key bytes sit at positions 5 and 6, so at least seven bytes are needed. In an
            // A7CommandBase header these hold CommandMode and CommandKind; a header with 0x07 and
            // 0x08 there is accepted.
            if (rawdata == null || rawdata.Length < 7)
            {
                return false;
            }
            var key = new Tuple<byte, byte>(rawdata[5], rawdata[6]);
            if (!A7CommandCheckFuncs.TryGetValue(key, out var checkFunc))
            {
                return false;
            }

            return checkFunc(command);
        }

        static bool CheckGeneralPurpose(CommandBase command)
        {
            var data = command.GetDataSection();
            // The key reorders the data section so that byte 0 comes last. A section starting 04
            // 01 00 00 00 yields (01,00,00,00,04), which is in the table.
            var key = new Tuple<byte, byte, byte, byte, byte>(data[1], data[2], data[3], data[4], data[0]);
            if (!GeneralPurposeCheckFuncs.TryGetValue(key, out var checkFunc))
            {
                return false;
            }

            return checkFunc();
        }
    }
}
