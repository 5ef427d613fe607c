// Stand-in for the Windows service manager, for builds off Windows: Mono's ServiceController
// throws NotImplementedException, and these machines have no service manager. It holds just the
// members that SyvaNex and ua call. A service's state is a word (Running or Stopped) in a text
// file named after the service in the working folder; without that file the service is not
// installed.
using System.IO;
using System.Threading;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        Running = 4
    }

    public class ServiceController : IDisposable
    {
        public ServiceController()
        {
        }

        public ServiceController(string name)
        {
            ServiceName = name;
        }

        public string ServiceName { get; set; }

        public ServiceControllerStatus Status
        {
            get
            {
                if (!File.Exists(ServiceName))
                    throw new InvalidOperationException("The service " + ServiceName + " is not installed.");
                return (ServiceControllerStatus)Enum.Parse(typeof(ServiceControllerStatus), File.ReadAllText(ServiceName).Trim());
            }
        }

        public void Stop()
        {
            if (Status != ServiceControllerStatus.Running)
                throw new InvalidOperationException("The service " + ServiceName + " is not running.");
            File.WriteAllText(ServiceName, "Stopped");
        }

        public void Start()
        {
            if (Status == ServiceControllerStatus.Running)
                throw new InvalidOperationException("The service " + ServiceName + " is already running.");
            File.WriteAllText(ServiceName, "Running");
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            DateTime ends = DateTime.Now + timeout;
            while (Status != desiredStatus)
            {
                if (DateTime.Now > ends)
                    throw new TimeoutException("The service " + ServiceName + " did not reach " + desiredStatus + " in time.");
                Thread.Sleep(250);
            }
        }

        public void Dispose()
        {
        }
    }
}
