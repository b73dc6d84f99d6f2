/*
 * Reads one alarm-history entry's error incidental information from an A7 drive. Update checks the
 * connection getter, the connection, the product-number getter and the product number in that
 * order, and logs and returns false at the first null. It then looks up the item list for that
 * product through PanatermManager and takes each item's Size, in list order. A
 * ComGetErrorAdditionalInformation is built from the history number, the maker-mode flag and those
 * sizes, and sent. Only a successful send replaces the inherited IncidentalInformations, and the
 * other AmpInfo values stay as they were.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A7Command;
using SampleProject.Model.Alarm;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;

namespace SampleProject.Model.DeviceInformation
{
    public class A7AmpInfo : AmpInfo
    {
        /// <summary>
        /// 製品型番を取得するメソッドのデリゲート
        /// </summary>
        private Func<string> getProductNo;

        /// <summary>
        /// Initializes a new instance of the <see cref="A7AmpInfo"/> class.
        /// </summary>
        /// <param name="getComFunc">The get COM function.</param>
        /// <param name="productNoFunc"></param>
        public A7AmpInfo(Func<ICom> getComFunc,Func<string> productNoFunc)
            : base(getComFunc)
        {
            // The delegate is stored, not called, so the product number is read fresh on every
            // Update.
            this.getProductNo = productNoFunc;
        }

        /// <summary>
        /// アンプ情報更新処理
        /// </summary>
        public override bool Update(int historyNumber)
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

            if (this.getProductNo == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "getProductNo is null");
                return false;
            }

            var productNo = this.getProductNo();
            if (productNo == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "productNo is null");
                return false;
            }
            // サイズリスト取得
            List<ErrorAdditionalInformationItem> errorAdditionalInformationItems = PanatermManager.Instance.GetErrorAdditionalInformationDB(productNo);
            // A null lookup result makes sizeList null and fails the update. An empty lookup
            // result gives an empty array, which passes this check and is sent as is.
            int[] sizeList = errorAdditionalInformationItems?.Select(x => x.Size).ToArray() ?? null;
            if (sizeList == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "sizeList is null");
                return false;
            }
            ComGetErrorAdditionalInformation commandData = new ComGetErrorAdditionalInformation(historyNumber,PanatermManager.Instance.IsMakerMode, sizeList);
            bool updateResult = com.SendCommand(commandData);

            if (!updateResult)
            {
                P7Log.Print(P7LogTypes.Abnormal, "付帯情報読み出しエラー");
            }
            else
            {
                // 戻り値を各アンプ情報に格納する
                this.IncidentalInformations = commandData.IncidentalInformations;
            }

            // On false, IncidentalInformations keeps whatever it held before the call.
            return updateResult;
        }
    }
}
