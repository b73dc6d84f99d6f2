/*
 * Links the tool processes on one machine over named-pipe WCF. Each process hosts its own
 * ToolsoftService endpoint, and the first to open the fixed master address becomes master and
 * keeps the registry of tools keyed by Id. A process that cannot open that address becomes a
 * slave, sends a Hello heartbeat every 3 s and tries to take over whenever a call to the master
 * fails. The master drops entries whose heartbeat is stale. The shared tools dictionary is touched
 * both by WCF calls and by background loops, so each access to it goes through toolsLock.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.ServiceModel;
using System.Threading.Tasks;
using Minas6Tools.Common;

namespace Minas6Tools
{
    public class ToolsComm
    {
        /// <summary>
        /// Stopped until Start, Master after this process opens the master host, Slave after that
        /// open fails.
        /// </summary>
        public enum Types
        {
            Master,
            Slave,
            Stopped
        }

        /// <summary>
        /// Created lazily by Instance on first access.
        /// </summary>
        private static ToolsComm instance;

        public Types Type { get; private set; } = Types.Stopped;

        private ServiceHost masterHost;

        private ServiceHost toolHost;

        /// <summary>
        /// Every process uses this same address; only one can open it at a time, and that open
        /// decides which process is master.
        /// </summary>
        private readonly string masterHostName = "net.pipe://localhost/WcfMinas6Tools/Master";
        private readonly string endPointName = "ep";

        /// <summary>
        /// Keyed by Toolsoft.Id; only the master process fills it.
        /// </summary>
        private Dictionary<string, Toolsoft> tools = new Dictionary<string, Toolsoft>();

        private readonly object toolsLock = new object();

        /// <summary>
        /// Invoked when a close request targets this process; when it is null, CloseDevice returns
        /// false.
        /// </summary>
        public Func<Toolsoft, Device, bool> CloseDeviceRequest { get; set; }

        public Toolsoft Myself { get; private set; }

        private ToolsComm()
        {
        }

        public static ToolsComm Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new ToolsComm();

                    // The tool identity is built from the current process id.
                    instance.Myself = new Toolsoft(Process.GetCurrentProcess().Id);
                    instance.Type = Types.Stopped;
                }

                return instance;
            }
        }

        public List<Toolsoft> Tools
        {
            get
            {
                // The master returns a copy made under the lock, so callers can enumerate it
                // without holding toolsLock.
                if (Type == Types.Master)
                {
                    lock (toolsLock)
                    {
                        return new List<Toolsoft>(this.tools.Values);
                    }
                }

                // A slave or stopped process asks the master over the pipe, opening a new channel
                // for each read.
                try
                {
                    using (var factory = new ChannelFactory<IMasterService>(new NetNamedPipeBinding(NetNamedPipeSecurityMode.None)))
                    {
                        var client = factory.CreateChannel(new EndpointAddress(this.masterHostName + "/" + this.endPointName));
                        var result = client.GetTools();
                        factory.Close();
                        return result;
                    }
                }
                catch (Exception ex)
                {
                    // Any failure, such as a master that has gone, starts a takeover attempt, and
                    // this read returns an empty list.
                    TryToBecomeMaster();
                    return new List<Toolsoft>();
                }
            }
        }

        public bool Start()
        {
            try
            {
                // The process's own endpoint is opened first; if that fails, Start returns false
                // and never tries to become master.
                var host = new ServiceHost(typeof(ToolsoftService), new Uri(Myself.HostName));
                host.AddServiceEndpoint(typeof(IToolsoftService), new NetNamedPipeBinding(NetNamedPipeSecurityMode.None), Myself.EndName);
                host.Open();
                toolHost = host;
            }
            catch
            {
                return false;
            }

            this.TryToBecomeMaster();
            return true;
        }

        public void Stop()
        {
            // The master removes itself from the registry and aborts its master host; slaves then
            // fail their next Hello and try to take over.
            if (Type == Types.Master)
            {
                lock (toolsLock)
                {
                    tools.Remove(Myself.Id);
                }
                masterHost.Abort();
            }
            else
            {
                try
                {
                    using (var factory = new ChannelFactory<IMasterService>(new NetNamedPipeBinding(NetNamedPipeSecurityMode.None)))
                    {
                        var client = factory.CreateChannel(new EndpointAddress(this.masterHostName + "/" + this.endPointName));
                        // keep false makes the master remove this entry; Type becomes Stopped only
                        // if the call succeeds, and that stops SlavePolling on its next pass.
                        client.Hello(Myself, false);
                        factory.Close();

                        this.Type = Types.Stopped;
                    }
                }
                catch { }
            }
        }

        public bool CloseDevice(Toolsoft target, Device dev)
        {
            // A request for this process runs the local handler. A request for another process
            // goes to that process's ToolsoftService, which calls its own CloseDevice, where the
            // target matches Myself, so the request ends there.
            if (target.Id.Equals(Myself.Id))
            {
                return CloseDeviceRequest?.Invoke(target, dev) ?? false;
            }

            try
            {
                using (var factory = new ChannelFactory<IToolsoftService>(new NetNamedPipeBinding(NetNamedPipeSecurityMode.None)))
                {
                    var client = factory.CreateChannel(new EndpointAddress($"{target.HostName}/{target.EndName}"));
                    // The remote tool's answer is returned to the caller.
                    var result = client.CloseDevice(target, dev);
                    factory.Close();
                    return result;
                }
            }
            catch
            {
                // Any failure to reach the target is reported as false.
                return false;
            }
        }

        internal bool HandleHello(Toolsoft tool, bool keep)
        {
            lock (toolsLock)
            {
                // The lock is held for the whole add, replace or remove.
                return HandleHelloLocked(tool, keep);
            }
        }

        private bool HandleHelloLocked(Toolsoft tool, bool keep)
        {
            // keep false removes the entry and returns true only if it was present; an unknown Id
            // returns false.
            if (!keep)
            {
                if (tools.ContainsKey(tool.Id))
                {
                    tools.Remove(tool.Id);
                    return true;
                }

                return false;
            }

            if (tools.ContainsKey(tool.Id))
            {
                // Replacing the stored object brings in the new Updated timestamp that
                // MasterPolling checks.
                tools[tool.Id] = tool;
            }
            else
            {
                tools.Add(tool.Id, tool);
            }

            // Adding or refreshing an entry always returns false.
            return false;
        }

        private void TryToBecomeMaster()
        {
            try
            {
                // Opening throws if another process already holds the master address, which sends
                // control to the catch.
                this.masterHost = new ServiceHost(typeof(MasterService), new Uri(this.masterHostName));
                this.masterHost.AddServiceEndpoint(typeof(IMasterService), new NetNamedPipeBinding(NetNamedPipeSecurityMode.None), endPointName);
                masterHost.Open();
                this.Type = Types.Master;
                lock (toolsLock)
                {
                    // The new master starts with only itself; slaves register again with their
                    // next heartbeat, within about 3 s.
                    tools.Clear();
                    tools.Add(Myself.Id, Myself);
                }

                Task.Run(MasterPolling);
            }
            catch (Exception ex)
            {
                // SlavePolling starts only when this process first turns slave, so repeated
                // failures from Tools or SlavePolling do not start extra loops.
                if (Type != Types.Slave)
                {
                    Type = Types.Slave;
                    Task.Run(SlavePolling);
                }
            }
        }

        /// <summary>
        /// Every 6 s, drops tools whose last heartbeat is more than 10 s old, never this process
        /// itself. tools is also changed by WCF calls on other threads, so access to it is locked.
        /// </summary>
        private void MasterPolling()
        {
            while (true)
            {
                try
                {
                    lock (toolsLock)
                    {
                        var removeKeys = new List<string>();
                        foreach (var kv in tools.Values)
                        {
                            // Example: with heartbeats every 3 s, an entry last updated 11 s ago
                            // is removed, which takes about three missed heartbeats.
                            if ((DateTime.Now - kv.Updated).TotalSeconds > 10 && !kv.Id.Equals(Myself.Id))
                            {
                                removeKeys.Add(kv.Id);
                            }
                        }

                        foreach (var e in removeKeys)
                        {
                            tools.Remove(e);
                        }
                    }

                    System.Threading.Thread.Sleep(1000 * 6);
                }
                catch (Exception ex)
                {
                    // Any exception ends the loop for good, and stale entries are then no longer
                    // removed.
                    break;
                }
            }
        }

        private void SlavePolling()
        {
            while (true)
            {
                try
                {
                    using (var factory = new ChannelFactory<IMasterService>(new NetNamedPipeBinding(NetNamedPipeSecurityMode.None)))
                    {
                        // Ends the loop once this process has become master or stopped.
                        if (Type != Types.Slave)
                        {
                            break; // 終了する
                        }

                        var client = factory.CreateChannel(new EndpointAddress(this.masterHostName + "/" + this.endPointName));
                        // The timestamp is refreshed before sending, so the master stores the time
                        // of this heartbeat.
                        Myself.Updated = DateTime.Now;

                        client.Hello(Myself, true);
                        factory.Close();
                    }
                }
                catch (Exception ex)
                {
                    // A failed heartbeat means the master is unreachable; if the takeover
                    // succeeds, Type becomes Master and the next pass exits.
                    TryToBecomeMaster();
                }

                System.Threading.Thread.Sleep(1000 * 3);
            }
        }
    }
}
