using System.Collections.Generic;
using System.ServiceModel;

namespace Minas6Tools.Common
{
    /// <summary>
    /// The master tool's pipe: slaves say hello (heartbeat or leave) and ask for the tool list.
    /// </summary>
    [ServiceContract]
    public interface IMasterService
    {
        [OperationContract]
        void Hello(Toolsoft data, bool keep);

        [OperationContract]
        List<Toolsoft> GetTools();
    }
}
