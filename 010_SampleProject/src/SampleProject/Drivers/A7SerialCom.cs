/*
 * Sends commands to a device over a serial port and reads back framed replies, optionally wrapping
 * each exchange in an encrypted form when EncryptLib is set. Every instance shares one
 * CdcConnector per port name, kept in PanatermManager.Instance.PortList. The dictionary is locked
 * while entries are added or removed, and each connector is locked for a whole open or
 * transaction. SendCommandCommon creates and opens the connector itself, so Connect is not
 * required before sending. Each exchange writes the packet, reads a header, derives the
 * data-section size from it and reads that many bytes. Checksum and data-validation failures are
 * resent a limited number of times; timeouts and exceptions close the port.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Threading;
using EncryptionLib;
using SampleProject.Drivers.PANATERM7;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.AmpConnect;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Drivers.WELVAREX7;
using A7Command = SampleProject.Drivers.PANATERM7.A7Command;

namespace SampleProject.Drivers
{
    /// <summary>
    /// A7用シリアル通信ドライバクラス
    /// </summary>
    public class A7SerialCom : ICom
    {
        /// <summary>
        /// Passed as the first constructor argument of every CdcConnector this class creates; it is
        /// separate from the attempt counter of 3 used in SendCommandCommon.
        /// </summary>
        const uint CdcRetryCount = 3;

        #region Properties

        /// <summary>
        /// Empty when no options are held, for example after DisConnect; this string is the port
        /// label in every communication log line.
        /// </summary>
        public string Port => serialOptions == null ? string.Empty : serialOptions.Port;

        /// <summary>
        /// -1 stands for "no options" once DisConnect has cleared them.
        /// </summary>
        public int PortNo => serialOptions?.PortInt ?? -1;

        /// <summary>
        /// ターゲット制御器ID
        /// </summary>
        public int TargetControllerId { get; set; } = int.MaxValue;

        public long ConnectionHandle { get; set; }

        /// <summary>
        /// When non-null, both public send methods run the exchange through a ComCrypto wrapper;
        /// when null, commands pass through CanSendPlainCommand first.
        /// </summary>
        public EncryptDllClass EncryptLib { get; set; }

        /// <summary>
        /// When true, commands that UsbBPCommandHelper rejects fail with Result Another before any
        /// port access.
        /// </summary>
        public bool IsUsbBP { get; set; }

        #endregion

        /// <summary>
        /// Also used as the lock object in Connect. DisConnect sets it to null, after which Close
        /// does nothing and sends return Another.
        /// </summary>
        private SampleProject.Model.AmpConnect.SerialOptions serialOptions;

        public A7SerialCom(SampleProject.Model.AmpConnect.SerialOptions serialOptions)
        {
            this.serialOptions = serialOptions;
        }

        /// <summary>
        /// 接続変化イベント
        /// </summary>
        public event Action<object, int> ConnectionChanged;

        #region 接続・切断

        /// <summary>
        /// 接続を行います
        /// </summary>
        /// <returns>true:成功　false:失敗</returns>
        public bool Connect()
        {
            try
            {
                // Serializes concurrent Connect calls made through the same options instance.
                lock (serialOptions)
                {
                    // The check-then-add runs under the dictionary lock so two instances naming
                    // the same port end up sharing one connector instead of racing to add it.
                    lock (SampleProject.Model.Managers.PanatermManager.Instance.PortList)
                    {
                        if (!PanatermManager.Instance.PortList.ContainsKey(serialOptions.Port))
                        {
                            PanatermManager.Instance.PortList.Add(serialOptions.Port, new CdcConnector(CdcRetryCount, 8, 3000));
                        }
                    }
                    // Only the per-port connector stays locked while opening, so other ports are
                    // not held up by this open and its wait.
                    var port = PanatermManager.Instance.PortList[serialOptions.Port];
                    lock (port)
                    {
                        if (!PanatermManager.Instance.PortList[serialOptions.Port].IsOpen)
                        {
                            // Opens only when the connector is not already open, so a second
                            // instance on the same port reuses the existing connection. A fresh
                            // open is followed by a 2 second wait before anything else happens.
                            if (!PanatermManager.Instance.PortList[serialOptions.Port].Open(serialOptions.Port, serialOptions.Baundrate, serialOptions.DataBit, serialOptions.ParityBit, serialOptions.StopBit))
                            {
                                return false;
                            }

                            // HW_PROTOCTLで弾かれるので
                            Thread.Sleep(2000);
                        }
                    }
                    // Also true when the port was already open and nothing was done.
                    return true;
                }
            }
            catch (Exception ex)
            {
                // On any exception the connector's buffers are purged under its lock, then Close
                // removes it from the dictionary so the next attempt builds a new one.
                P7Log.Print(P7LogTypes.Exception, "Exception " + ex.Message);
                if (serialOptions != null)
                {
                    if (PanatermManager.Instance.PortList.ContainsKey(serialOptions.Port))
                    {
                        var port = PanatermManager.Instance.PortList[serialOptions.Port];
                        lock (port)
                        {
                            PanatermManager.Instance.PortList.TryGetValue(serialOptions.Port, out var com);
                            com?.ComPurge();
                        }
                    }
                }
                Close();
                return false;
            }
        }

        /// <summary>
        /// 切断を行います
        /// </summary>
        /// <returns>true:成功　false:失敗</returns>
        public bool DisConnect()
        {
            // Close must run before the options are cleared because it looks the connector up by
            // serialOptions.Port; its result is always true.
            var ret = Close();
            serialOptions = null;
            return ret;
        }

        #endregion

        /// <summary>
        /// モーターにコマンドを送信します
        /// </summary>
        /// <param name="command">コマンド</param>
        /// <returns></returns>
        public bool SendCommand(CommandBase command)
        {
            // Here an error byte with the high bit set counts as a failed send.
            return SendCommandCommon(command, EncryptLib != null);
        }

        /// <summary>
        /// モーターにコマンドを送信します
        /// <see cref="CommandResultTypes.ErrorResponse"/>も正常系に含む
        /// </summary>
        /// <param name="command">コマンド</param>
        /// <returns></returns>
        public bool SendCommandForGetMotorError(CommandBase command)
        {
            // Unlike SendCommand, any reply that passes the data-section check returns true,
            // leaving ErrorResultCode for the caller to read.
            return SendCommandCommon(command, EncryptLib != null, false);
        }

        /// <summary>
        /// The order is: reject checks, get or create and open the connector, then loop send, read
        /// header, read data, verify, read the error byte. Only checksum or validation failures
        /// loop; every other outcome returns from inside the loop or breaks to the OkResponse exit.
        /// </summary>
        private bool SendCommandCommon(CommandBase command, bool isEncrypt, bool isCommandErrorAsSendError = true)
        {
            bool IsCommandError(byte errorResultCode)
            {
                // Only the top bit decides: 0x85 is an error, 0x05 is not.
                return (errorResultCode & 0x80) == 0x80;
            }

            // Built once before the loop, so every resend goes through the same wrapper instance,
            // while the packet bytes themselves are rebuilt on each pass.
            var comCrypto = isEncrypt ? new A7Command.ComCrypto(command, EncryptLib) : null;
            try
            {
                // Presets a success result, because the lenient mode returns true without setting
                // Result again.
                if (!isCommandErrorAsSendError)
                {
                    command.Result = CommandResultTypes.OkResponse;
                    command.ErrorResultCode = 0;
                }

                // USBBPにコマンド送信不可のコマンドはエラー
                // (CmdAlarmClearを省略しているが、GetMotorError(KEEP含む)をする状況下では送信可能なので省略で問題ない)
                if (IsUsbBP && !UsbBPCommandHelper.CanSendUsbBPCommand(command))
                {
                    P7Log.Print(P7LogTypes.Communication, $"isSendUsbBPCommand is false command:{command.GetType().Name}");
                    command.Result = CommandResultTypes.Another;
                    return false;
                }

                // 暗号化する想定のコマンドは平文送信を不可とする
                if (!isEncrypt && !CanSendPlainCommand(command))
                {
                    command.Result = CommandResultTypes.Another;
                    return false;
                }

                // Reached after DisConnect; the check comes after the USB BP and plain-text gates,
                // so those may log first.
                if (serialOptions == null)
                {
                    command.Result = CommandResultTypes.Another;
                    return false;
                }

                // Same shared creation as in Connect, since a send may come before any Connect
                // call.
                lock (PanatermManager.Instance.PortList)
                {
                    if (!PanatermManager.Instance.PortList.ContainsKey(serialOptions.Port))
                    {
                        PanatermManager.Instance.PortList.Add(serialOptions.Port, new CdcConnector(CdcRetryCount, 8, 3000));
                    }
                }

                var port = PanatermManager.Instance.PortList[serialOptions.Port];
                lock (port)
                {
                    // Must run while holding the connector lock; on failure it has already set
                    // Result to Another.
                    if (!OpenPortIfClosed(command))
                    {
                        return false;
                    }

                    // Counts remaining resends. It drops only on a checksum error or a
                    // DataValidationFailed code, and timeouts return at once. Starting at 3, three
                    // failed replies bring it to 0, and the fourth pass ends with Result Timeout,
                    // a purge and Close.
                    int i = 3;
                    while (true)
                    {
                        // Re-checked on every pass in the strict encrypted mode before the port is
                        // touched again.
                        if (isCommandErrorAsSendError && isEncrypt && serialOptions == null)
                        {
                            command.Result = CommandResultTypes.Another;
                            return false;
                        }

                        // The Timeout result here also covers attempts that failed on checksum or
                        // validation rather than on a timeout.
                        if (i <= 0)
                        {
                            PanatermManager.Instance.PortList[serialOptions.Port].ComPurge();
                            // リトライ失敗
                            P7Log.Print(P7LogTypes.Abnormal, "受信処理のリトライ回数が上限に達しました");
                            Close();
                            command.Result = CommandResultTypes.Timeout;
                            return false;
                        }

                        // Cleared per attempt so a stale code from an earlier reply cannot leak
                        // into this one.
                        command.ErrorResultCode = 0;
                        // 通信パケットの作成
                        var dataSection = isEncrypt ? comCrypto.GetDataSection() : command.GetDataSection();
                        byte[] sendData = isEncrypt ? comCrypto.CreateCommandbuffer() : command.CreateCommandbuffer();
                        // データ部を結合
                        if (dataSection != null)
                        {
                            sendData = sendData.Concat(dataSection).ToArray();
                        }
                        if (isEncrypt)
                        {
                            // In encrypted mode the command's SendAllData is logged as well as the
                            // transmitted bytes.
                            P7ComLog.Print(Port, ComBounds.SEND, command.SendAllData, 0, command.SendAllData.Length, detailMode: 4);
                        }
                        P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, detailMode: 4);
                        // 送信
                        PanatermManager.Instance.PortList[serialOptions.Port].Write(sendData);
                        // 受信(ヘッダー)
                        var recvHeaderSize = isEncrypt ? comCrypto.HeaderSize : command.HeaderSize;
                        // Null from Read is treated as a header timeout.
                        var recvHeaderData = PanatermManager.Instance.PortList[serialOptions.Port].Read(recvHeaderSize);
                        if (recvHeaderData == null)
                        {
                            // 受信処理失敗
                            PanatermManager.Instance.PortList[serialOptions.Port].ComPurge();
                            P7Log.Print(P7LogTypes.Abnormal, "通信タイムアウトが発生しました(recvHeader)");
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            command.Result = CommandResultTypes.Timeout;
                            // A header timeout closes and removes the connector, while a
                            // data-section timeout below closes it but keeps the entry.
                            Close();
                            return false;
                        }
                        // 受信データサイズ
                        ushort packetleng = GetRecieveDataSize(recvHeaderData);
                        // 受信(データ部)
                        var recvDataSection = PanatermManager.Instance.PortList[serialOptions.Port].Read(packetleng);
                        if (recvDataSection == null)
                        {
                            // 受信処理失敗
                            PanatermManager.Instance.PortList[serialOptions.Port].ComPurge();
                            P7Log.Print(P7LogTypes.Abnormal, "通信タイムアウトが発生しました(データ部)");
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            command.Result = CommandResultTypes.Timeout;
                            Close(false);
                            return false;
                        }
                        // Header and data are joined only for logging; verification and the error
                        // byte use recvDataSection alone.
                        var recvData = recvHeaderData.Concat(recvDataSection).ToArray();
                        P7ComLog.Print(Port, ComBounds.RECV, recvData, 0, recvData.Length, detailMode: 4);
                        // コマンドの受信データにセット
                        if (!(isEncrypt ? comCrypto.SetDataSection(recvDataSection) : command.SetDataSection(recvDataSection)))
                        {
                            // ChecksumError
                            PanatermManager.Instance.PortList[serialOptions.Port].ComPurge();
                            command.Result = CommandResultTypes.ErrorResponse;
                            i--;
                            // 受信処理エラー
                            P7Log.Print(P7LogTypes.Abnormal, "SendComamnd SetDataSectionError");
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                            P7ComLog.Print(Port, ComBounds.RECV, recvData, 0, recvData.Length, isAbnormal: true, detailMode: 4);
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            if (isCommandErrorAsSendError)
                            {
                                Close(false);
                                // If the reopen fails, Result is overwritten to Another by
                                // OpenPortIfClosed.
                                if (!OpenPortIfClosed(command))
                                {
                                    return false;
                                }
                            }
                            continue;
                        }

                        if (isEncrypt)
                        {
                            // The security code is read after the wrapper has parsed the data
                            // section.
                            switch (comCrypto.SecurityExtendedErrorCode)
                            {
                                case SecurityExtendedErrorCode.OK:
                                    // 何もしない
                                    break;
                                // Handled like a checksum error, but the port is never reopened,
                                // even in strict mode.
                                case SecurityExtendedErrorCode.DataValidationFailed:
                                    // リトライ必要
                                    PanatermManager.Instance.PortList[serialOptions.Port].ComPurge();
                                    command.Result = CommandResultTypes.ErrorResponse;
                                    i--;
                                    // 受信処理エラー
                                    P7Log.Print(P7LogTypes.Abnormal, "SendComamnd SetDataSectionError");
                                    P7Log.Print(P7LogTypes.Abnormal, "==========");
                                    P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                                    P7ComLog.Print(Port, ComBounds.RECV, recvData, 0, recvData.Length, isAbnormal: true, detailMode: 4);
                                    P7Log.Print(P7LogTypes.Abnormal, "==========");
                                    continue;
                                // Other codes are reported through ConnectionChanged, except for
                                // ComUnauthReq, and processing then carries on to the error byte
                                // rather than failing here.
                                default:
                                    if (!(command is A7Command.ComUnauthReq))
                                    {
                                        ConnectionChanged?.Invoke(this, (int)comCrypto.SecurityExtendedErrorCode);
                                    }
                                    break;
                            }

                            // 受信結果を出力
                            P7ComLog.Print(Port, ComBounds.RECV, command.RecieveAllData, 0, command.RecieveAllData.Length, detailMode: 4);
                        }

                        // エラーコードの取得
                        //recvDataに対してSetDataSection()を実行するとrecvDataに対するコマンド応答を状態変数に割り当てる
                        //その状態変数を使用しているので注意。
                        if (isEncrypt)
                        {
                            // The last byte of the data section holds the result code. A
                            // zero-length data section makes this index -1, which throws and ends
                            // in the exception path with Result Exception.
                            comCrypto.ErrorResultCode = recvDataSection[packetleng - 1];
                        }
                        else
                        {
                            command.ErrorResultCode = recvDataSection[packetleng - 1];
                        }

                        // 正常処理のみ継続するメソッドの場合はエラーレスポンスの際も正常処理とする
                        if (!isCommandErrorAsSendError)
                        {
                            // Returns true whatever the error byte holds; Result keeps whatever
                            // value it has at this point.
                            return true;
                        }

                        // The encrypted branch checks two codes: the wrapper's code, written just
                        // above, and the command's own ErrorResultCode, which this method reset to
                        // 0 and did not write again here.
                        if(isEncrypt)
                        {
                            P7ComLog.Print(Port, ComBounds.RECV, command.RecieveAllData, 0, command.RecieveAllData.Length, detailMode: 4);

                            comCrypto.ErrorResultCode = recvDataSection[packetleng - 1];
                            if (IsCommandError(comCrypto.ErrorResultCode))
                            {
                                command.Result = CommandResultTypes.ErrorResponse;
                                P7Log.Print(P7LogTypes.Abnormal, $"SendComamnd Error ErrorCode[{comCrypto.ErrorResultCode}]");
                                P7Log.Print(P7LogTypes.Abnormal, "==========");
                                P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                                P7ComLog.Print(Port, ComBounds.RECV, recvData, 0, recvData.Length, isAbnormal: true, detailMode: 4);
                                P7Log.Print(P7LogTypes.Abnormal, "==========");
                                return false;
                            }
                            // Breaking out of the loop leads to the OkResponse exit.
                            if (!IsCommandError(command.ErrorResultCode))
                            {
                                break;
                            }
                            command.Result = CommandResultTypes.ErrorResponse;
                            P7Log.Print(P7LogTypes.Abnormal, $"SendComamnd Error ErrorCode[{command.ErrorResultCode}]");
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            P7ComLog.Print(Port, ComBounds.SEND, command.SendAllData, 0, command.SendAllData.Length, isAbnormal: true, detailMode: 4);
                            P7ComLog.Print(Port, ComBounds.RECV, command.RecieveAllData, 0, command.RecieveAllData.Length, isAbnormal: true, detailMode: 4);
                            P7Log.Print(P7LogTypes.Abnormal, "==========");
                            return false;
                        }
                        else
                        {
                            // The plain branch has a single code, taken from the last byte of the
                            // reply.
                            if (IsCommandError(command.ErrorResultCode))
                            {
                                command.Result = CommandResultTypes.ErrorResponse;
                                P7Log.Print(P7LogTypes.Abnormal, $"SendComamnd Error ErrorCode[{recvDataSection[packetleng - 1]}]");
                                P7Log.Print(P7LogTypes.Abnormal, "==========");
                                P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                                P7ComLog.Print(Port, ComBounds.RECV, recvData, 0, recvData.Length, isAbnormal: true, detailMode: 4);
                                P7Log.Print(P7LogTypes.Abnormal, "==========");
                                return false;
                            }
                        }

                        // Add data_validation_failed check of Authenticate and ChallengeRequest.
                        bool dataValidationFailed = false;
                        // These two command types carry their own SecurityExtendedErrorCode, and a
                        // DataValidationFailed value there triggers a resend even though the error
                        // byte was clean.
                        if ((command is WELVAREX7.A7Command.ComAuthReq authCmd && authCmd.SecurityExtendedErrorCode == SecurityExtendedErrorCode.DataValidationFailed) ||
                            (command is A7Command.ComChallengeRequest challengeRequest && challengeRequest.SecurityExtendedErrorCode == SecurityExtendedErrorCode.DataValidationFailed))
                        {
                           dataValidationFailed = true;
                        }
                        // Every other command, and these two without that code, leave the loop as
                        // a success.
                        if(!dataValidationFailed)
                        {
                            break;
                        }

                        // リトライ必要ならキャッシュをクリアして再送
                        PanatermManager.Instance.PortList[serialOptions.Port].ComPurge();
                        command.Result = CommandResultTypes.ErrorResponse;
                        i--;
                        // 受信処理エラー
                        P7Log.Print(P7LogTypes.Abnormal, "SendComamnd SetDataSectionError");
                        P7Log.Print(P7LogTypes.Abnormal, "==========");
                        P7ComLog.Print(Port, ComBounds.SEND, sendData, 0, sendData.Length, isAbnormal: true, detailMode: 4);
                        P7ComLog.Print(Port, ComBounds.RECV, recvData, 0, recvData.Length, isAbnormal: true, detailMode: 4);
                        P7Log.Print(P7LogTypes.Abnormal, "==========");
                    }

                    // Reached only through a break, after a reply whose checked error bytes had
                    // the high bit clear.
                    command.Result = CommandResultTypes.OkResponse;
                    return true;
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, "Exception " + ex.Message);
                // Same cleanup as in Connect: purge under the connector lock, then Close removes
                // the entry; Result is marked Exception.
                if (serialOptions != null && PanatermManager.Instance.PortList.ContainsKey(serialOptions.Port))
                {
                    var port = PanatermManager.Instance.PortList[serialOptions.Port];
                    lock (port)
                    {
                        PanatermManager.Instance.PortList.TryGetValue(serialOptions.Port, out var com);
                        com?.ComPurge();
                    }
                }
                command.Result = CommandResultTypes.Exception;
                Close();
                return false;
            }
        }

        /// <summary>
        /// Opens the port when it is closed. When it cannot be opened, command.Result is Another
        /// and false is returned.
        /// </summary>
        private bool OpenPortIfClosed(CommandBase command)
        {
            // Callers must already hold the connector's lock and must have checked that
            // serialOptions is non-null.
            if (!PanatermManager.Instance.PortList[serialOptions.Port].IsOpen)
            {
                if (!PanatermManager.Instance.PortList[serialOptions.Port].Open(serialOptions.Port, serialOptions.Baundrate, serialOptions.DataBit, serialOptions.ParityBit, serialOptions.StopBit))
                {
                    command.Result = CommandResultTypes.Another;
                    return false;
                }

                // HW_PROTOCTLで弾かれるので
                Thread.Sleep(2000);
            }
            return true;
        }

        /// <summary>
        /// モーターを切断します
        /// </summary>
        /// <returns>true:成功 false:失敗</returns>
        private bool Close(bool excuteRemove = true)
        {
            // ret only decides logging and removal; the method returns true in every case.
            bool ret = true;
            if (serialOptions == null)
            {
                return ret;
            }

            // Locks the dictionary, not the connector, so it can run while another thread holds
            // the connector lock.
            lock (PanatermManager.Instance.PortList)
            {
                if (PanatermManager.Instance.PortList.ContainsKey(serialOptions.Port))
                {
                    if (PanatermManager.Instance.PortList[serialOptions.Port].IsOpen)
                    {
                        ret = PanatermManager.Instance.PortList[serialOptions.Port].Close();
                        if (ret == true)
                        {
                            P7Log.Print(P7LogTypes.Communication, "Port:" + serialOptions.Port + " Close");
                        }

                        // An open connector is removed only when its Close succeeded. One that is
                        // already closed is removed whenever excuteRemove is true.
                        if (ret && excuteRemove == true)
                        {
                            PanatermManager.Instance.PortList.Remove(serialOptions.Port);
                        }
                    }
                    else
                    {
                        if (excuteRemove == true)
                        {
                            PanatermManager.Instance.PortList.Remove(serialOptions.Port);
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// 受信データサイズ取得
        /// </summary>
        private ushort GetRecieveDataSize(byte[] header)
        {
            // relative_address, service_onlyを取得
            byte service = Convert.ToByte(header[2] & 0x0F);
            // The low nibble of header[2] is the service value and the high nibble is the relative
            // value.
            byte relative = Convert.ToByte(header[2] >> 4);
            // Only service 0x0E with relative 0 marks an error reply, whose length field includes
            // 6 bytes that are not read as data.
            if (service == 0x0E && relative == 0)
            {
                // エラー応答時は、データ部ｻｲｽﾞを固定とする
                var payloadSize = 0x06;
                // Values below 0xFF are a one-byte length: header[0] = 0x0A gives 10 - 6 = 4
                // bytes. 0xFF switches to a two-byte little-endian length in header[3] and
                // header[4]: 0x01, 0x02 gives 0x0201 = 513 - 6 = 507 bytes.
                if (header[0] < 0xFF)
                {
                    return (ushort)((header[0]) - payloadSize);
                }
                else
                {
                    byte low = header[3];
                    return (ushort)(((header[4] << 8) + low) - payloadSize);
                }
            }
            else
            {
                // For any other reply, header[0] is the data-section size as it stands.
                return header[0];
            }
        }

        /// <summary>
        /// Builds the command's buffer only to inspect it. A7CommandBase commands pass when byte 5
        /// is 0x00 or 0xFF; other commands pass when the low nibble of byte 2 is 0. Anything else,
        /// including a buffer too short to hold that byte, is logged and refused.
        /// </summary>
        private bool CanSendPlainCommand(CommandBase command)
        {
            var sendData = command.CreateCommandbuffer();
            if (sendData == null)
            {
                return false;
            }

            if (command is WELVAREX7.A7Command.A7CommandBase)
            {
                if (sendData.Length > 5 && (sendData[5] == 0x00 || sendData[5] == 0xFF))
                {
                    return true;
                }
            }
            else if (sendData.Length > 2 && (sendData[2] & 0x0F) == 0x00)
            {
                return true;
            }

            // The blocked packet is logged as comma-separated decimal byte values.
            List<string> headers = new List<string>();
            for (int i = 0; i < sendData.Length; i++)
            {
                headers.Add(sendData[i].ToString());
            }

            P7Log.Print(P7LogTypes.Abnormal, $"暗号化が必要なコマンドを平文で送信しようとしたためブロック, header:{string.Join(",", headers)}");
            return false;
        }
    }
}
