// Stand-in for the mock-device process that SampleProject starts beside itself (MockManager.ExitMockProcess
// ends it) and that announces its devices through CyleVik's MockApi. It announces one plain mock device,
// named by the setting SAMPLEPROJECT_MOCK_DEVICE="productNo,serialNo"; without the setting it announces none.
using System;
using System.Collections.Generic;
using CyleVik;

namespace SampleProject.Model.Managers
{
    public static class MockProcess
    {
        public static void Start(MockApi mockApi)
        {
            string[] device = (Environment.GetEnvironmentVariable("SAMPLEPROJECT_MOCK_DEVICE") ?? string.Empty).Split(',');
            if (device.Length == 2)
            {
                mockApi.RaiseEvent(new Dictionary<CyleVik.Types.EventName, CyleVik.Device> { { CyleVik.Types.EventName.ADD_DEVICE, new CyleVik.Device(device[0], device[1]) } });
            }
        }
    }
}
