/*
 * Carries one event's payload, either devices or text keyed by event name, so it can be handed to
 * every registered listener and serialized. Each public constructor fills only one of the two
 * dictionaries, and the other keeps its empty default. Custom serialization writes both
 * dictionaries under fixed keys, and the deserializing constructor reads them back under the same
 * keys.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace CyleVik
{
    /// <summary>
    /// MockEventArgクラス
    /// </summary>
    [Serializable()]
    public class MockEventArg : ISerializable
    {
        /// <summary>
        /// 共有Device
        /// </summary>
        private Dictionary<Types.EventName, Device> sharedParameters =
            new Dictionary<Types.EventName, Device>();
        /// <summary>
        /// 共通TEXT
        /// </summary>
        private Dictionary<Types.EventName, string> sharedTextDatas =
            new Dictionary<Types.EventName, string>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parameters"></param>
        public MockEventArg(
            Dictionary<Types.EventName, Device> parameters)
        {
            // The caller's dictionary is stored by reference rather than copied, so later changes
            // the caller makes to it show through this argument.
            SharedParameters = parameters;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parameters"></param>
        public MockEventArg(
            Dictionary<Types.EventName, string> parameters)
        {
            // As with the device constructor, sharedParameters stays the empty dictionary from its
            // initializer.
            SharedTextDatas = parameters;
        }

        /// <summary>
        /// SharedParameter
        /// </summary>
        public Dictionary<Types.EventName, Device> SharedParameters
        {
            get
            {
                return this.sharedParameters;
            }
            set
            {
                this.sharedParameters = value;
            }
        }

        /// <summary>
        /// SharedText
        /// </summary>
        public Dictionary<Types.EventName, string> SharedTextDatas
        {
            get
            {
                return this.sharedTextDatas;
            }
            set
            {
                this.sharedTextDatas = value;
            }
        }

        #region << ISerializable メンバ >>

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        [System.Security.Permissions.SecurityPermissionAttribute(
          System.Security.Permissions.SecurityAction.LinkDemand,
          SerializationFormatter = true)]
        public MockEventArg(
            SerializationInfo info, StreamingContext context)
        {
            // Field initializers run before this body, so GetType() here sees the empty default
            // dictionary and asks for the concrete Dictionary type.
            SharedParameters = (Dictionary<Types.EventName, Device>)
                info.GetValue("SharedParameters", SharedParameters.GetType());
            // The key string must match the one written in GetObjectData, or GetValue finds no
            // entry.
            SharedTextDatas = (Dictionary<Types.EventName, string>)
                info.GetValue("SharedTextDatas", SharedTextDatas.GetType());
        }

        /// <summary>
        /// シリアライズデータ設定
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        [System.Security.Permissions.SecurityPermissionAttribute(
          System.Security.Permissions.SecurityAction.LinkDemand,
          SerializationFormatter = true)]
        public void GetObjectData(
            SerializationInfo info, StreamingContext context)
        {
            // Both dictionaries are always written, including the one a constructor left empty, so
            // the reading constructor finds both keys.
            info.AddValue("SharedParameters", SharedParameters,
                    SharedParameters.GetType());
            info.AddValue("SharedTextDatas", SharedTextDatas,
                    SharedTextDatas.GetType());
        }
        #endregion
    }
}
