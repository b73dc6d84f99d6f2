/*
 * WCF service that the master process hosts; it passes heartbeats to ToolsComm.HandleHello and
 * returns the master's tool list.
 */
using System.Collections.Generic;
using Minas6Tools.Common;

namespace Minas6Tools
{
    public class MasterService : IMasterService
    {
        public void Hello(Toolsoft data, bool keep)
        {
            ToolsComm.Instance.HandleHello(data, keep);
        }

        public List<Toolsoft> GetTools()
        {
            return ToolsComm.Instance.Tools;
        }
    }
}
