/*
 * Per-process WCF endpoint that passes incoming close-device requests to this process's
 * ToolsComm.CloseDevice.
 */
using Minas6Tools.Common;

namespace Minas6Tools
{
    internal class ToolsoftService : IToolsoftService
    {
        public bool CloseDevice(Toolsoft target, Device dev)
        {
            return ToolsComm.Instance.CloseDevice(target, dev);
        }
    }
}
