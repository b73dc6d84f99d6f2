/*
 * Holds values read from a drive with ComAmpInformationRead: a history number, the incidental,
 * life, RTEX and safety-unit lists, and a reserve value. The constructor stores a connection
 * getter and fills the lists with placeholder values. Update(int) forwards to Update(status,
 * history). That method builds the command from the status when the history number is -1, and from
 * the history number otherwise. After a successful send, ComAmpInformationReadUpdate stores
 * response element 0 as HistoryNumber. It then copies the remaining elements into the one list
 * that the command's SystemMode selects. A failed send changes nothing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Logs;

namespace SampleProject.Model.DeviceInformation
{
    public class AmpInfo
    {
        /// <summary>
        /// Gets the history number.
        /// </summary>
        public long HistoryNumber { get; private set; }

        /// <summary>
        /// 付帯情報
        /// </summary>
        public List<long?> IncidentalInformations { get; protected set; } = new List<long?>();


        /// <summary>
        /// ライフ情報
        /// </summary>
        public List<long?> LifeInformations { get; private set; } = new List<long?>();

        /// <summary>
        /// 従局エラー
        /// </summary>
        public List<long?> RtexInformations { get; private set; } = new List<long?>();

        /// <summary>
        /// セーフティ情報
        /// </summary>
        public List<long?> SafetyUnitInformations { get; private set; } = new List<long?>();

        /// <summary>
        /// Gets the reserve value.
        /// </summary>
        public long ReserveValue { get; private set; }

        /// <summary>
        /// Gets the get COM.
        /// </summary>
        /// <value>
        /// The get COM.
        /// </value>
        protected Func<ICom> GetCom { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="AmpInfo"/> class.
        /// </summary>
        /// <param name="getComFunc">The get COM function.</param>
        public AmpInfo(Func<ICom> getComFunc)
        {
            // The getter is only invoked inside Update, so a null delegate surfaces later as a
            // logged false return, not as an error here.
            this.GetCom = getComFunc;

            this.Initialize();
        }

        /// <summary>
        /// アンプ情報更新処理
        /// </summary>
        public virtual bool Update(int historyNumber)
        {
            // With -1 this reads user incidental information. With any other number, the command
            // is built from that number alone and the status given here is not passed to it.
            return this.Update(System9FCommandStatus.ErrorIncidentalInformation_User, historyNumber);
        }

        /// <summary>
        /// アンプ情報更新処理
        /// </summary>
        /// <param name="system9FCommand">A6ステータスコード</param>
        /// <param name="historyNumber"></param>
        public bool Update(System9FCommandStatus system9FCommand, int historyNumber = -1)
        {
            if (this.GetCom == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "getComm is null");
                return false;
            }

            ICom com = this.GetCom();
            if (com == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "com is null");
                return false;
            }
            // -1 is the sentinel that selects the status-code constructor. It is also the default
            // value of the parameter.
            ComAmpInformationRead commandData = historyNumber == -1 ? new ComAmpInformationRead(system9FCommand) : new ComAmpInformationRead(historyNumber);
            bool updateResult = com.SendCommand(commandData);

            if (!updateResult)
            {
                // The log text tells the two kinds of request apart, using the same -1 test.
                if (historyNumber == -1)
                    P7Log.Print(P7LogTypes.Abnormal, "付帯情報読み出しエラー");
                else
                    P7Log.Print(P7LogTypes.Abnormal, "内部変数一括読み込みエラー");
            }
            else
            {
                // 戻り値を各アンプ情報に格納する
                this.ComAmpInformationReadUpdate(commandData);
            }

            return updateResult;
        }

        /// <summary>
        /// ライフ情報を更新する
        /// </summary>
        /// <param name="list">The list.</param>
        public void UpdateLifeInformations(List<long?> list)
        {
            // 一旦クリアしてから再登録
            this.LifeInformations.Clear();

            // The list is cleared and refilled in place rather than replaced, so references
            // already handed out see the new values. A null argument throws.
            for (int i = 0; i < list.Count(); i++)
            {
                this.LifeInformations.Add(list[i]);
            }
        }

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        private void Initialize()
        {
            // Range(20, 56) yields 20 through 75, which is 56 values. Each loop below starts at
            // index 1, so every list gets 55 entries. The incidental, RTEX and safety lists get 21
            // through 75, and the life list gets 55 zeros.
            List<int> commandList = Enumerable.Range(20, 56).ToList();

            // initialize history number
            this.HistoryNumber = 100;

            // initialize incidental information
            for (int i = 1; i < commandList.Count(); i++)
            {
                this.IncidentalInformations.Add(commandList[i]);
            }

            // initialize life information
            for (int i = 1; i < commandList.Count(); i++)
            {
                this.LifeInformations.Add(0);
            }

            // initialize rtex information
            for (int i = 1; i < commandList.Count(); i++)
            {
                this.RtexInformations.Add(commandList[i]);
            }

            // initialize safety information
            for (int i = 1; i < commandList.Count(); i++)
            {
                this.SafetyUnitInformations.Add(commandList[i]);
            }

            // initialize reserve value
            this.ReserveValue = 100;
        }

        /// <summary>
        /// Com_AmpInformationReadの戻り値を格納する
        /// </summary>
        /// <param name="commandData"></param>
        private void ComAmpInformationReadUpdate(ComAmpInformationRead commandData)
        {
            // 応答データを解析し、各アンプ情報に格納
            List<long> list = commandData.ResponseData;

            System9FCommandStatus mode = commandData.SystemMode;

            // An empty response is logged and leaves every value, HistoryNumber included,
            // unchanged.
            if (list.Count <= 0)
            {
                P7Log.Print(P7LogTypes.Abnormal, "list.Count is Zero");
                return;
            }

            // 履歴番号
            this.HistoryNumber = list[0];

            // モード
            switch (mode)
            {
                // Both incidental-information statuses, user and manufacturer, fill the same list.
                case System9FCommandStatus.ErrorIncidentalInformation_User:
                case System9FCommandStatus.ErrorIncidentalInformation_Manufacturer:


                    // 付帯情報
                    this.IncidentalInformations.Clear();
                    for (int i = 1; i < list.Count(); i++)
                    {
                        this.IncidentalInformations.Add(list[i]);
                    }

                    break;
                // This branch reads list[15], so it needs at least 16 elements. That element is
                // also copied by the loop, so it appears both as ReserveValue and as
                // LifeInformations[14].
                case System9FCommandStatus.LifeInformation:
                    // ライフ情報
                    this.LifeInformations.Clear();
                    for (int i = 1; i < list.Count(); i++)
                    {
                        this.LifeInformations.Add(list[i]);
                    }

                    // リザーブ値
                    this.ReserveValue = list[15];

                    break;

                // Reads list[6], so it needs at least 7 elements. The same value also appears as
                // RtexInformations[5].
                case System9FCommandStatus.RTEXCommunicationError:
                    // rtex情報
                    this.RtexInformations.Clear();
                    for (int i = 1; i < list.Count(); i++)
                    {
                        this.RtexInformations.Add(list[i]);
                    }

                    // リザーブ値
                    this.ReserveValue = list[6];

                    break;

                // Reads list[5], so it needs at least 6 elements. The same value also appears as
                // SafetyUnitInformations[4].
                case System9FCommandStatus.SafetyUnitInformation:
                    // Safety情報
                    this.SafetyUnitInformations.Clear();
                    for (int i = 1; i < list.Count(); i++)
                    {
                        this.SafetyUnitInformations.Add(list[i]);
                    }

                    // リザーブ値
                    this.ReserveValue = list[5];
                    break;
                // Any other mode updates only HistoryNumber.
                default:
                    break;
            }
        }
    }
}
