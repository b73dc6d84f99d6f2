using System;
using System.Runtime.Serialization;

namespace Minas6Tools.Common
{
    /// <summary>
    /// One running tool process in the ToolsComm registry: its id, the named-pipe address it
    /// serves, and the time of its last heartbeat.
    /// </summary>
    [DataContract]
    public class Toolsoft
    {
        public Toolsoft(int processId)
        {
            Id = processId.ToString();
            HostName = "net.pipe://localhost/WcfMinas6Tools/" + Id;
            EndName = "ep";
            Updated = DateTime.Now;
        }

        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public string HostName { get; set; }

        [DataMember]
        public string EndName { get; set; }

        [DataMember]
        public DateTime Updated { get; set; }
    }
}
