/*
 * Sends A6-format commands to a MINAS amplifier through a MinasDriver and stores the reply back
 * into the command object. SendCommand and SendCommandForGetMotorError both funnel into
 * SendCommandCommon. Only the isCommandErrorAsSendError flag differs: it decides whether an error
 * bit in the reply's last byte, or a failed open, is written into the command's Result.
 * SendCommandCommon opens the driver on demand, then sends and receives. It closes the driver on a
 * null reply, a non-OK result or any exception, so the next call reopens it. The driver is shared
 * state: DisConnect closes the same instance the send path opens.
 */
using System;
using System.Linq;
using SampleProject.Drivers.PANATERM7;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Logs;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Drivers.WELVAREX7;

namespace SampleProject.Drivers
{
    /// <summary>
    /// A6シリアル通信用のISerialCom実装クラス
    /// </summary>
    public class A6SerialCom : ICom
    {

        /// <summary>
        /// デバイスへのアクセス権を持つクラス
        /// </summary>
        private readonly MinasDriver minasDriver;

        /// <summary>
        /// こちらには用途なし
        /// 一応用意だけして渡してる
        /// </summary>
        public int TargetControllerId { get; set; } = int.MaxValue;


        #region Method

        /// <summary>
        /// 
        /// </summary>
        /// <param name="minasDriver"></param>
        public A6SerialCom(MinasDriver minasDriver)
        {
            // The driver is kept for every later call; Connect never opens it, so
            // SendCommandCommon opens it itself when IsOpen is false.
            this.minasDriver = minasDriver;

            //ハンドルを使うケースもないので、サイトでは使われてない
            this.ConnectionHandle = minasDriver.ConnectionHandle;
        }

        #endregion


        #region ISerialCom methods

        /// <summary>
        ///  コネクションの状態が変更した際に通知するためのイベントデスガード <br/>
        ///  ただし内部用
        /// </summary>
        public event Action<object, int> ConnectionChanged;

        /// <summary>
        /// サイト共通部ではnullチェックぐらいでしか使われていない
        /// DLという実装クラスの型ごとにハンドルの型も異なるため、実行時にキャストを言用と判断したらしい
        /// </summary>
        public long ConnectionHandle { get; set; }

        /// <summary>
        /// 使われてない
        /// </summary>
        public byte PortNo { get { return minasDriver.AmpNo; } }


        /// <summary>
        /// 使われてる
        /// </summary>
        public bool IsUsbBP { get; set; }

        /// <summary>
        /// 呼ばれない
        /// MinasDriverインスタンス内でOpenが確立されているため、何もせずtrueを返す
        /// </summary>
        /// <returns></returns>
        public bool Connect()
        {
            // Returns true without touching minasDriver, so a true result says nothing about
            // whether the port is open.
            return true;
        }

        /// <summary>
        /// 呼ばれている
        /// </summary>
        /// <returns></returns>
        public bool DisConnect()
        {
            // Starts true so that a null driver counts as a successful disconnect; otherwise the
            // result is whatever Close returns.
            bool bRet = true;
            if(minasDriver != null)
                bRet &= minasDriver.Close();

            return bRet;
        }

        /// <summary>
        /// 呼ばれてる
        /// </summary>
        /// <param name="commandbase"></param>
        /// <returns></returns>
        public bool SendCommand(CommandBase commandbase)
        {
            // Uses the default flag of true, so a reply whose last byte has bit 0x80 set makes
            // this return false with Result set to ErrorResponse.
            return this.SendCommandCommon(commandbase);
        }
        
        /// <summary>
        /// 呼ばれてる
        /// 関数が呼ばれる意味だけ通常のSendCommandとは呼び分けができるようになっている
        /// エラー取得側の関数はエラーを返しても送信失敗にならないので、CommandBase内のエラーフラグはセットされない
        /// </summary>
        /// <param name="command"></param>
        /// <returns></returns>
        public bool SendCommandForGetMotorError(CommandBase command)
        {
            // Passing false keeps an error bit in the reply from failing the call or changing
            // Result. The raw byte is still left in ErrorResultCode for the caller to read.
            return this.SendCommandCommon(command, false);
        }


        /// <summary>
        /// 単に共通化しただけ
        /// </summary>
        /// <param name="commandbase"></param>
        /// <returns></returns>
        private bool SendCommandCommon(CommandBase commandbase, bool isCommandErrorAsSendError = true)
        {
            bool IsCommandError(byte errorResultCode)
            {
                // Only the top bit is tested: 0x85 & 0x80 = 0x80 counts as an error, while 0x05 &
                // 0x80 = 0 does not.
                return (errorResultCode & 0x80) == 0x80;
            }

            // Non-A6 commands are refused before any I/O, so the driver is neither opened nor
            // closed for them.
            if(!(commandbase is A6CommandBase))
            {
                P7Log.Print(P7LogTypes.Abnormal, "A6コマンドフォーマットでないコマンドを送信しようとしたためブロック");
                return false;
            }

            A6CommandBase command = commandbase as A6CommandBase;


            try
            {
                if(!minasDriver.IsOpen)
                {
                    MinasDriver.ComUsbResult iRet;
                    // When opening fails, Result is set to CommandNotPossible only in the normal
                    // send mode; the error-read mode returns false and leaves Result as it was.
                    if(!minasDriver.Open(minasDriver.AmpNo, out iRet))
                    {
                        if(isCommandErrorAsSendError)
                        {
                            command.Result = CommandResultTypes.CommandNotPossible;
                        }
                        return false;
                    }

                    // Waits two seconds after a fresh open before the first exchange; an already
                    // open driver skips this wait.
                    System.Threading.Thread.Sleep(2000);
                }

                // The counter is decremented only when SetDataSection rejects a reply, so at most
                // three exchanges take place. Null replies, non-OK results and error bits leave
                // the loop at once without retrying.
                for(int ble=3; ble>0; )
                {
                    // Cleared on every attempt so a code from an earlier try is not left behind if
                    // this attempt fails before a reply is read.
                    command.ErrorResultCode = 0;
                    byte[] data = command.GetDataSection();
                    // The frame is rebuilt on each attempt: the header from CreateCommandbuffer,
                    // followed by the data section when the command has one.
                    byte[] buffer = command.CreateCommandbuffer();

                    if(data != null)
                    {
                        buffer = buffer.Concat(data).ToArray();
                    }

                    // Logs the outgoing frame before sending; the repeated logs in the failure
                    // branches use the other flag value and are bracketed by separator lines.
                    P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                    ComBounds.SEND,
                                    buffer,
                                    0,
                                    buffer.Length,
                                    false,
                                    3);

                    //0 / -1 / nullの可能性があるよ
                    byte[] recvBuf = minasDriver.SendAndReceive(command, buffer);

                    //ヌル返し時
                    if(recvBuf == null)
                    {
                        // On a null reply the driver is closed and false returned; Result is not
                        // changed here, so it keeps whatever SendAndReceive left in it.
                        P7Log.Print(P7LogTypes.Abnormal, "SendAndReceive recvBuf is null");
                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                                        ComBounds.SEND,
                                                        buffer,
                                                        0,
                                                        buffer.Length,
                                                        true,
                                                        3);

                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                        minasDriver.Close();
                        return false;
                    }

                    // Relies on SendAndReceive having written command.Result. Any value other than
                    // OK logs both frames, closes the driver and fails without retrying.
                    if(command.Result != CommandResultTypes.OK)
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "SendAndReceive return Result not OK result:" + command.Result.ToString());
                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                                        ComBounds.SEND,
                                                        buffer,
                                                        0,
                                                        buffer.Length,
                                                        true,
                                                        3);

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                                        ComBounds.RECV,
                                                        recvBuf,
                                                        0,
                                                        recvBuf.Length,
                                                        true,
                                                        3);
                        
                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                        //2023.10.17
                        //途切れてしまったので調査のためにCloseしちゃう
                        minasDriver.Close();                  
                        return false;
                    }

                    int sendLength = isCommandErrorAsSendError ? buffer.Length : recvBuf.Length;
                    P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                    ComBounds.RECV,
                                    recvBuf,
                                    0,
                                    sendLength,
                                    false,
                                    3);

                    // The last byte of the reply is taken as the result code, so a reply must hold
                    // at least one byte at this point.
                    command.ErrorResultCode = recvBuf[recvBuf.Length - 1];

                    //if ETX = CommErrorcode, this is a comm errorcode.                      
                    if(IsCommandError(command.ErrorResultCode) && isCommandErrorAsSendError)
                    {
                        // Reached only in the normal send mode; the reply data is not passed to
                        // SetDataSection in this case.
                        command.Result = CommandResultTypes.ErrorResponse;

                        P7Log.Print(P7LogTypes.Abnormal, "SendComamnd Error ErrorCode[" + command.ErrorResultCode.ToString() + "]");
                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                        ComBounds.SEND,
                                        buffer,
                                        0,
                                        buffer.Length,
                                        true,
                                        3);

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                        ComBounds.RECV,
                                        recvBuf,
                                        0,
                                        recvBuf.Length,
                                        true,
                                        3);
                        
                        P7Log.Print(P7LogTypes.Abnormal, "==========");


                        return false;
                    }

                    //データ格納領域部分だけ切り出し
                    byte[] commad_data = new byte[recvBuf.Length - command.HeaderSize];
                    // Copies everything after the header into the data slice, including the last
                    // byte read above. For example, a 10-byte reply with HeaderSize 4 gives 6
                    // bytes taken from offset 4.
                    Buffer.BlockCopy(recvBuf, (int)command.HeaderSize, commad_data, 0, commad_data.Length);
                                                            
                    // A true result ends the loop and the method returns true; the command now
                    // holds the parsed reply.
                    if(command.SetDataSection(commad_data))
                    {
                        //成功リターン
                        break;
                    }

                        // Result is marked ErrorResponse before the retry. A later successful
                        // attempt does not reset it here; it is left to SendAndReceive on that
                        // attempt.
                        command.Result = CommandResultTypes.ErrorResponse;
                        --ble;

                        P7Log.Print(P7LogTypes.Abnormal, "SendComamnd SetDataSectionError");
                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                                        ComBounds.SEND,
                                                        buffer,
                                                        0,
                                                        buffer.Length,
                                                        true,
                                                        3);

                        P7ComLog.Print(string.Format("AmpNo.{0}", minasDriver.AmpNo),
                                                        ComBounds.RECV,
                                                        commad_data,
                                                        0,
                                                        commad_data.Length,
                                                        true,
                                                        3);
                       
                        P7Log.Print(P7LogTypes.Abnormal, "==========");

                    if(ble == 0)
                    {
                        // After the third rejected reply, this exception is caught by the handler
                        // below, so the final Result is Exception rather than ErrorResponse, and
                        // the driver is closed.
                        throw new Exception("リトライ回数超過");
                    }
                }//end of for["3" Send Try]

                return true;
            }
            catch(Exception ex)
            {
                //2023.08.07
                //原因はともかく例外が飛んだ場合は、通信が継続して不安定になるので都度クローズとしている
                //再度Openすることはできるので万が一Openが必要な場合でもCloseを厚く張っておく
                P7Log.Print(P7LogTypes.Exception, ex.InnerException);


                // Every exception ends the same way: Result is set to Exception, the driver is
                // closed, and false is returned. The next call will then reopen the driver.
                command.Result = CommandResultTypes.Exception;
                minasDriver.Close();
                return false;
            }
        }
        #endregion

        #region Event methods

        /// <summary>
        /// イベントを投げる処理
        /// 内部的投擲
        /// </summary>
        private void OnConnectionChanged()
        {
            // Copies the delegate to a local first, so a handler removed between the null check
            // and the call cannot cause a null invocation; it passes this object and 0 as the
            // arguments.
            Action<object, int> handler = this.ConnectionChanged;

            if(handler != null)
            {
                handler(this, 0);
            }
        }
        #endregion
    }
}
