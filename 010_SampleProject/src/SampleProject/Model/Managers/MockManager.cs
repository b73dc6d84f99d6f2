/*
 * Keeps an in-memory list of mock devices that a CyleVik MockApi fills through events, and that
 * connection code reads when it builds mock amps. The constructor registers the event handler and
 * starts MockProcess, so the first read of Instance starts the mock side. Every read and write of
 * the list goes through one lock. Readers get either one matching device or a copy of the whole
 * list. The path of a wave graph data file also arrives through the events and is kept for later
 * reads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CyleVik;

namespace SampleProject.Model.Managers
{
    /// <summary>
    /// CyleVik のモックデバイスを保持し、モック通信（MockCom）が答えるデバイスを選ぶシングルトン
    /// </summary>
    public class MockManager
    {
        /// <summary>
        /// Lazy delays the constructor, and with it MockProcess.Start, until Instance is first
        /// read.
        /// </summary>
        private static readonly Lazy<MockManager> instance = new Lazy<MockManager>(() => new MockManager());
        private readonly MockApi mockApi = new MockApi();
        private readonly object lockObject = new object();
        private string mockWaveGraphDataFilePath = string.Empty;

        private MockManager()
        {
            // The listener is registered before MockProcess.Start is called.
            this.mockApi.RegistEventListener(this.OnMockEvent);
            MockProcess.Start(this.mockApi);
        }

        public static MockManager Instance => instance.Value;

        /// <summary>モックデバイス</summary>
        public List<CyleVik.Device> MockDevices { get; } = new List<CyleVik.Device>();

        /// <summary>品番とシリアル番号でモックデバイスを取得する</summary>
        public CyleVik.Device GetMockDevice(string productNo, string serialNo)
        {
            lock (this.lockObject)
            {
                return this.MockDevices.FirstOrDefault(d => d.ProductNo == productNo && d.SerialNo == serialNo);
            }
        }

        /// <summary>モックデバイスの一覧を取得する</summary>
        public List<CyleVik.Device> GetMockDevices()
        {
            lock (this.lockObject)
            {
                // A copy is returned so callers can enumerate it without the lock while events
                // keep changing the list.
                return this.MockDevices.ToList();
            }
        }

        /// <summary>モックの波形データファイルのパス（無ければ空）</summary>
        public string GetMockWaveGraphDataFilePath()
        {
            // This is read without the lock. OnMockEvent only ever replaces the whole string.
            return this.mockWaveGraphDataFilePath;
        }

        /// <summary>モックを終了する</summary>
        public void ExitMockProcess()
        {
            lock (this.lockObject)
            {
                // Only the device list is cleared. The event listener stays registered, and the
                // wave graph path is kept.
                this.MockDevices.Clear();
            }
        }

        private void OnMockEvent(MockEventArg arg)
        {
            lock (this.lockObject)
            {
                foreach (var pair in arg.SharedParameters)
                {
                    // Devices are matched by product number and serial number. current is null
                    // when no device matches.
                    var current = this.MockDevices.FirstOrDefault(d => d.ProductNo == pair.Value.ProductNo && d.SerialNo == pair.Value.SerialNo);
                    switch (pair.Key)
                    {
                        case CyleVik.Types.EventName.REMOVE_DEVICE:
                            // When no device matched, null is passed to Remove, which leaves the
                            // list unchanged unless it holds a null entry.
                            this.MockDevices.Remove(current);
                            break;
                        default:
                            // 追加と状態変化は、同じデバイスの最新の状態で置き換える
                            if (current != null)
                            {
                                // Replacing the entry at its index keeps the device's place in the
                                // list.
                                this.MockDevices[this.MockDevices.IndexOf(current)] = pair.Value;
                            }
                            else
                            {
                                this.MockDevices.Add(pair.Value);
                            }

                            break;
                    }
                }

                if (arg.SharedTextDatas.TryGetValue(CyleVik.Types.EventName.SET_WAVE_GRAPH_DATA, out var path))
                {
                    // A null path is stored as an empty string, so the getter keeps returning a
                    // non-null value.
                    this.mockWaveGraphDataFilePath = path ?? string.Empty;
                }
            }
        }
    }
}
