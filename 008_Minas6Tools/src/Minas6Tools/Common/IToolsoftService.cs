using System.ServiceModel;

namespace Minas6Tools.Common
{
    /// <summary>
    /// Each tool's own pipe: another tool asks it to let go of a device.
    /// </summary>
    [ServiceContract]
    public interface IToolsoftService
    {
        [OperationContract]
        bool CloseDevice(Toolsoft target, Device dev);
    }
}
