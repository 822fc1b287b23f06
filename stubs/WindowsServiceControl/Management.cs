// Stand-in for WMI (System.Management), written from the callers in this project: the query
// SELECT * FROM Win32_Service WHERE Name = '...' finds a service's registry key, and its ChangeStartMode
// method sets the key's Start value (Boot 0, System 1, Automatic 2, Manual 3, Disabled 4).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ServiceProcess;
using System.Text.RegularExpressions;
using Microsoft.Win32;

namespace System.Management
{
    /// <summary>
    /// Answers the Win32_Service query by name by looking the service up under the registry's
    /// services key. It carries out ChangeStartMode by writing the chosen mode's index as that
    /// key's Start value. Any other query or method throws NotSupportedException.
    /// </summary>
    public class ManagementBaseObject
    {
        private readonly Dictionary<string, object> properties = new Dictionary<string, object>();

        public object this[string propertyName]
        {
            // An unknown property name gives null in this stub, whereas System.Management throws a
            // ManagementException.
            get { object value; return properties.TryGetValue(propertyName, out value) ? value : null; }
            set { properties[propertyName] = value; }
        }
    }

    public class ManagementObject : ManagementBaseObject
    {
        private static readonly string[] StartModes = { "Boot", "System", "Automatic", "Manual", "Disabled" };
        private readonly string serviceName;

        internal ManagementObject(string serviceName)
        {
            this.serviceName = serviceName;
            this["Name"] = serviceName;
        }

        public ManagementBaseObject GetMethodParameters(string methodName)
        {
            CheckMethod(methodName);
            return new ManagementBaseObject();
        }

        public ManagementBaseObject InvokeMethod(string methodName, ManagementBaseObject inParameters, object options)
        {
            CheckMethod(methodName);
            int start = Array.IndexOf(StartModes, inParameters["StartMode"] as string);
            if (start < 0)
                throw new ArgumentException("Unknown start mode: " + inParameters["StartMode"]);
            using (RegistryKey service = Registry.LocalMachine.OpenSubKey(ServiceController.ServicesKey + "\\" + serviceName, true))
                service.SetValue("Start", start);
            ManagementBaseObject result = new ManagementBaseObject();
            result["ReturnValue"] = 0u;
            return result;
        }

        private static void CheckMethod(string methodName)
        {
            if (methodName != "ChangeStartMode")
                throw new NotSupportedException("Win32_Service." + methodName + " is not supported here.");
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> objects;

        internal ManagementObjectCollection(List<ManagementObject> objects)
        {
            this.objects = objects;
        }

        public IEnumerator GetEnumerator()
        {
            return objects.GetEnumerator();
        }
    }

    public class ManagementObjectSearcher
    {
        private static readonly Regex ServiceQuery = new Regex(
            @"^\s*SELECT\s+\*\s+FROM\s+Win32_Service\s+WHERE\s+Name\s*=\s*'((?:[^'\\]|\\.)*)'\s*$", RegexOptions.IgnoreCase);
        private readonly string query;

        public ManagementObjectSearcher(string queryString)
        {
            query = queryString;
        }

        public ManagementObjectCollection Get()
        {
            Match match = ServiceQuery.Match(query);
            if (!match.Success)
                throw new NotSupportedException("Only the Win32_Service query by name is supported here: " + query);
            string name = Regex.Replace(match.Groups[1].Value, @"\\(.)", "$1");
            List<ManagementObject> found = new List<ManagementObject>();
            using (RegistryKey service = Registry.LocalMachine.OpenSubKey(ServiceController.ServicesKey + "\\" + name))
            {
                if (service != null)
                    found.Add(new ManagementObject(name));
            }
            return new ManagementObjectCollection(found);
        }
    }
}
