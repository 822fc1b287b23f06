/*
 * Reads and rewrites XML configuration files in the application's base directory. It re-points
 * service endpoint addresses to a given host, writes SQL Server or Access connection strings and
 * chooses which one is the default, and parses those strings back into public string fields. Each
 * public method loads its file fresh, edits nodes in memory and saves over the same file.
 * UpdateInstance, UpdateInstancemdb and SetServicePath edit whatever document loadFromConfig and
 * InstanceExists last stored in the shared xmlDoc field. Connection strings are written in a fixed
 * field order that ReadConfigValue relies on when it splits them by position.
 */
using System;
using System.Configuration;
using System.Data.Sql;
using System.Xml;

namespace UpdateConfig
{
    public class clsUpdateConfigClass : System.Configuration.AppSettingsReader
    {
        /// <summary>
        /// Set by loadConfigDoc to the service config file name each time that method loads.
        /// </summary>
        public string docName = String.Empty;
        /// <summary>
        /// This and the following string fields are outputs of ReadConfigValue; each keeps its
        /// previous value when the matching connection string is missing or fails to parse.
        /// </summary>
        public string strAccessPath = String.Empty;
        public string strSqlServerName = String.Empty;
        public string strSqlDatabase = String.Empty;
        public string strSqlUserId = String.Empty;
        public string strSqlPassword = String.Empty;
        public string strIntSecurity = String.Empty;
        public string strSqlWindowServerName = String.Empty;
        public string strSqlWindowDatabase = String.Empty;
        public string strWindowsIntSecurity = String.Empty;

        /// <summary>
        /// Reused by several methods as scratch for the last section they selected, so its value
        /// only reflects the most recent call.
        /// </summary>
        private XmlNode node;
        private XmlNode nodeservice;
        /// <summary>
        /// Shared by loadFromConfig, InstanceExists, UpdateInstance, UpdateInstancemdb and
        /// SetServicePath; each reloads or replaces it, and the editing methods save whatever it
        /// holds last.
        /// </summary>
        private XmlDocument xmlDoc;
        private int _configType;

        public int ConfigType
        {
            get { return _configType; }
            set { _configType = value; }
        }

        /// <summary>
        /// Rewrites each appSettings value and service endpoint address in the service config that
        /// looks like a process-service URL, so its host becomes ipaddress, then saves the file. A
        /// missing appSettings section or a load failure throws. Any other failure in the outer
        /// try, including the save, returns false.
        /// </summary>
        public bool SetClientValue(string ipaddress)
        {
            XmlDocument cfgDoc = new XmlDocument();
            cfgDoc = loadConfigDoc(cfgDoc);
            node = cfgDoc.SelectSingleNode("configuration/appSettings");
            string str = "";

            if (node == null)
            {
                throw new InvalidOperationException("Appsettings section not found");

            }
            try
            {
                foreach (XmlNode xNode in node)
                {

                    // A child without attributes, such as an XML comment, throws here outside the
                    // inner try, so the outer catch returns false and nothing is saved. The server
                    // connection-string key is left untouched.
                    if (xNode.Attributes["key"].Value != "ConnectionStringServer")
                    {
                        try
                        {
                            // Three URL shapes are checked in this order. An entry matching none
                            // is left as is, and so is one whose value has no slash after index 7,
                            // through the empty catch.
                            if (xNode.Attributes["value"].Value.Contains("FENROTORProcessService/"))
                            {

                                str = xNode.Attributes["value"].Value.Substring(xNode.Attributes["value"].Value.IndexOf("/", 7));
                                str = str.Substring(1);
                                str = str.Replace("FENROTORProcessService/", "");
                                if (str.Contains(".svc"))
                                {
                                    str = str.Replace(".svc", "");
                                }
                                if (str == "Service")
                                {
                                    str = "ProcessService"; 
                                }
                                str = "http://" + ipaddress + "/" + str;

                                xNode.Attributes["value"].Value = str;
                            }
                            else if (xNode.Attributes["value"].Value.Contains("/ProcessService"))
                            {

                                // Everything after the host is kept, so a path ProcessService/x
                                // stays ProcessService/x and only the host changes.
                                str = xNode.Attributes["value"].Value.Substring(xNode.Attributes["value"].Value.IndexOf("/", 7));
                                str = str.Substring(1);
                          
                                str = "http://" + ipaddress + "/" + str;

                                xNode.Attributes["value"].Value = str;
                            }
                            else if (xNode.Attributes["value"].Value.Contains("/Service"))
                            {

                                str = xNode.Attributes["value"].Value.Substring(xNode.Attributes["value"].Value.IndexOf("/", 7));
                                str = str.Substring(1);
                                // A bare Service path is renamed ProcessService, as in the first
                                // branch; longer paths keep their text.
                                if (str == "Service")
                                {
                                    str = "ProcessService"; 
                                }
                                str = "http://" + ipaddress + "/" + str;

                                xNode.Attributes["value"].Value = str;
                            }
                        }
                        catch
                        {
                        }
                    }
                }
                // This check is still inside the outer try, so a missing serviceModel section
                // makes the method return false rather than throw, and nothing is saved.
                XmlNode node1 = cfgDoc.SelectSingleNode("//system.serviceModel");
                if (node1 == null)
                {
                    throw new InvalidOperationException("Services section not found");
                }
                // An XPath starting with // searches the whole document from the root, not only
                // below node1.
                XmlNode node2 = node1.SelectSingleNode("//services");
                if (node2 != null)
                {
                    foreach (XmlNode xNode in node2)
                    {
                        try
                        {
                            // xNode["endpoint"] is the first endpoint child element; a service
                            // without one, or a non-element child, throws and is skipped by the
                            // empty catch. The same three branches as for appSettings apply to the
                            // address attribute.
                            if (xNode["endpoint"].Attributes["address"].Value.Contains("FENROTORProcessService/"))
                            {
                                str = xNode["endpoint"].Attributes["address"].Value.Substring(xNode["endpoint"].Attributes["address"].Value.IndexOf("/", 7));
                                str = str.Substring(1);
                                str = str.Replace("FENROTORProcessService/", "");
                                if (str.Contains(".svc"))
                                {
                                    str = str.Replace(".svc", "");
                                }
                                if (str == "Service")
                                {
                                    str = "ProcessService";
                                }
                                str = "http://" + ipaddress + "/" + str;

                                xNode["endpoint"].Attributes["address"].Value = str;
                            }
                            else if (xNode["endpoint"].Attributes["address"].Value.Contains("/ProcessService"))
                            {
                                str = xNode["endpoint"].Attributes["address"].Value.Substring(xNode["endpoint"].Attributes["address"].Value.IndexOf("/", 7));
                                str = str.Substring(1);
                                str = "http://" + ipaddress + "/" + str;

                                xNode["endpoint"].Attributes["address"].Value = str;
                            }
                            else if (xNode["endpoint"].Attributes["address"].Value.Contains("/Service"))
                            {
                                str = xNode["endpoint"].Attributes["address"].Value.Substring(xNode["endpoint"].Attributes["address"].Value.IndexOf("/", 7));
                                str = str.Substring(1);
                                if (str == "Service")
                                {
                                    str = "ProcessService"; 
                                }
                                str = "http://" + ipaddress + "/" + str;

                                xNode["endpoint"].Attributes["address"].Value = str;
                            }

                        }
                        catch
                        {
                        }
                    }
                }
                // Written through saveConfigDoc, which rethrows, so a failed write lands in the
                // catch below and yields false.
                saveConfigDoc(cfgDoc, AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Applies the same host rewrite to the configurator's own config file, but to the inner
        /// XML of each setting's first child rather than to attributes. A load failure or a missing
        /// applicationSettings section throws. Errors inside the try, including the save, return
        /// false.
        /// </summary>
        public bool SetClientTestValue(string ipaddress)
        {
            XmlDocument cfgDoc = new XmlDocument();
            cfgDoc.XmlResolver = null;
            cfgDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service Configurator.exe.Config");

            nodeservice = cfgDoc.SelectSingleNode("//applicationSettings");
            if (nodeservice == null)
            {
                throw new InvalidOperationException("applicationSettings section not found");

            }
            try
            {

                // Found anywhere in the document because of //; if this settings group is absent,
                // the file is still saved unchanged and true is returned.
                XmlNode nNode = nodeservice.SelectSingleNode("//RenvaZo.Properties.Settings");
                if (nNode != null)
                {
                    string str;
                    foreach (XmlNode xNode in nNode)
                    {
                       
                        // There is no per-setting try here, so a setting with no child nodes makes
                        // the whole call return false before anything is saved.
                        if (xNode.ChildNodes[0].InnerXml.Contains("FENROTORProcessService/"))
                        {
                            str = xNode.ChildNodes[0].InnerXml.Substring(xNode.ChildNodes[0].InnerXml.IndexOf("/", 7));
                            str = str.Substring(1);
                            str = str.Replace("FENROTORProcessService/", "");
                            if (str.Contains(".svc"))
                            {
                                str = str.Replace(".svc", "");
                            }
                            if (str == "Service")
                            {
                                str = "ProcessService";
                            }
                            // Assigning InnerXml parses the string as markup, and the new URL
                            // replaces the first child's content.
                            xNode.ChildNodes[0].InnerXml = "http://"+ ipaddress + "/" + str;
                        }
                        else if (xNode.ChildNodes[0].InnerXml.Contains("/ProcessService"))
                        {
                            str = xNode.ChildNodes[0].InnerXml.Substring(xNode.ChildNodes[0].InnerXml.IndexOf("/", 7));
                            str = str.Substring(1);

                            xNode.ChildNodes[0].InnerXml = "http://" + ipaddress + "/" + str;
                        }
                        else if (xNode.ChildNodes[0].InnerXml.Contains("/Service"))
                        {
                            str = xNode.ChildNodes[0].InnerXml.Substring(xNode.ChildNodes[0].InnerXml.IndexOf("/", 7));
                            str = str.Substring(1);
                            if (str == "Service")
                            {
                                str = "ProcessService"; 
                            }
                            xNode.ChildNodes[0].InnerXml = "http://" + ipaddress + "/" + str;
                        }
                    }
                }

                saveConfigDoc(cfgDoc, AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service Configurator.exe.config");
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Points every service endpoint address and every serviceMetadata httpGetUrl at host value
        /// under a fixed path segment, in two passes over the same document. The file is saved
        /// after the first pass. If the behaviors section is missing, the endpoint changes are
        /// therefore already on disk when the exception is thrown.
        /// </summary>
        public bool SetValue(string value, string foldername)
        {
            XmlDocument cfgDoc = new XmlDocument();
            cfgDoc.XmlResolver = null;

            cfgDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
            node = cfgDoc.SelectSingleNode("//system.serviceModel");
            if (node == null)
            {
                throw new InvalidOperationException("applicationSettings section not found");

            }
            try
            {
                XmlNode nNode = node.SelectSingleNode("//services");
                if (nNode != null)
                {
                    foreach (XmlNode xNode in nNode)
                    {
                        try
                        {
                            if (xNode["endpoint"].Attributes["address"].Value.Contains("GreyhoundSE/"))
                            {
                                xNode["endpoint"].Attributes["address"].Value = xNode["endpoint"].Attributes["address"].Value.Replace("GreyhoundSE/", "");
                                xNode["endpoint"].Attributes["address"].Value = "http://" + value + "/GreyhoundSE" + xNode["endpoint"].Attributes["address"].Value.Substring(xNode["endpoint"].Attributes["address"].Value.IndexOf("/", 7));
                            }
                            else
                            {
                                xNode["endpoint"].Attributes["address"].Value = "http://" + value + "/GreyhoundSE" + xNode["endpoint"].Attributes["address"].Value.Substring(xNode["endpoint"].Attributes["address"].Value.IndexOf("/", 7));

                            }
                        }
                        catch
                        {
                        }
                    }
                }
                saveConfigDoc(cfgDoc, AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
            }
            catch
            {
                return false;
            }

            // Selected from the same in-memory document, which already holds the endpoint edits.
            node = cfgDoc.SelectSingleNode("//behaviors");
            if (node == null)
            {
                throw new InvalidOperationException("applicationSettings section not found");

            }
            try
            {
                XmlNode nNode = node.SelectSingleNode("//serviceBehaviors");
                if (nNode != null)
                {
                    foreach (XmlNode xNode in nNode)
                    {
                        try
                        {
                            // Here the segment is matched with a leading slash rather than a
                            // trailing one, and the URL is rebuilt the same way. A behavior
                            // without a serviceMetadata element or httpGetUrl attribute is skipped
                            // by the empty catch.
                            if (xNode["serviceMetadata"].Attributes["httpGetUrl"].Value.Contains("/GreyhoundSE"))
                            {
                                xNode["serviceMetadata"].Attributes["httpGetUrl"].Value = xNode["serviceMetadata"].Attributes["httpGetUrl"].Value.Replace("/GreyhoundSE", "");
                                xNode["serviceMetadata"].Attributes["httpGetUrl"].Value = "http://" + value + "/GreyhoundSE" + xNode["serviceMetadata"].Attributes["httpGetUrl"].Value.Substring(xNode["serviceMetadata"].Attributes["httpGetUrl"].Value.IndexOf("/", 7));
                            }
                            else
                            {
                                xNode["serviceMetadata"].Attributes["httpGetUrl"].Value = "http://" + value + "/GreyhoundSE" + xNode["serviceMetadata"].Attributes["httpGetUrl"].Value.Substring(xNode["serviceMetadata"].Attributes["httpGetUrl"].Value.IndexOf("/", 7));
                            }
                        }
                        catch
                        {
                        }
                    }
                }

                // Saves again, overwriting the first save with both sets of edits.
                saveConfigDoc(cfgDoc, AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Loads the service's XML configuration file from the application directory.
        /// </summary>
        /// <param name="foldername">Configuration option selected.</param>
        /// <returns>Returns the XML document containing the file.</returns>
        public XmlDocument loadFromConfig(string foldername)
        {
            // Stores the loaded document in xmlDoc as well as returning it; the editing methods
            // rely on the field, not on the return value.
            xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
            return xmlDoc;
        }
        /// <summary>
        /// This function is used for filling all the connection settings to the config file
        /// </summary>
        /// <param name="username">Authentication username to be used</param>
        /// <param name="pwd">Authentication password to be used</param>
        /// <param name="servername">Database server name / IP Address</param>
        /// <param name="DBName">Database instance name</param>
        /// <param name="foldername">Configuration Option Selected</param>
        /// <param name="authmode">Authentication mode selected</param>

        public void UpdateInstance(string username, string pwd, string servername, string DBName,
            string foldername, string authmode)
        {
            // This empty document is replaced by the one loadFromConfig loads, and again by
            // InstanceExists, which loads the same file; the later document is the one edited and
            // saved.
            xmlDoc = new XmlDocument();
            string cs = "";

            //load from config XML
            loadFromConfig(foldername);

            //Check if the instance name already exists, if not return the function
            if (!InstanceExists("ConnectionStringServer", foldername))
            {
                throw new ArgumentNullException("name",
                    "<ConnectionStringServer> " +
                    "does not exist in the configuration. Update failed.");
            }
            XmlNode node;
            node = xmlDoc.SelectSingleNode("configuration/connectionStrings");

            //Get the connection string based on the authentication mode
            if (authmode == "SQL")
            {
                // Field order matters: ReadConfigValue splits on ';' and reads server, catalog,
                // user, password and integrated security at positions 0 to 4. With S, D, U and P
                // this gives server=S;Initial Catalog=D;User ID=U;Password=P;Integrated
                // Security=false;.
                cs = "server=" + servername + ";Initial Catalog=" + DBName + ";User ID=" + username
                     + ";Password=" + pwd + ";Integrated Security=false;";
                
                foreach (XmlNode xNode in node)
                {
                    // The null-conditional operators skip comment nodes and entries without a name
                    // attribute instead of throwing.
                    if (xNode.Attributes?["name"]?.Value == "ConnectionStringServer")
                    {
                        xNode.Attributes["connectionString"].Value = cs;
                    }
                }

                //Update the default value in config with the update config name
                XmlNode dataNode = xmlDoc.SelectSingleNode("configuration/dataConfiguration");
                // There is no null check, so a config without dataConfiguration or its
                // defaultDatabase attribute throws here and the file is not saved.
                dataNode.Attributes["defaultDatabase"].Value =
                    "ConnectionStringServer";
            }
            else
            {
                // Three fields, which ReadConfigValue reads back at positions 0 to 2 into the
                // Windows-authentication fields.
                cs = "server=" + servername + ";Initial Catalog=" + DBName + ";Integrated Security=true;";

                foreach (XmlNode xNode in node)
                {
                    if (xNode.Attributes?["name"]?.Value == "Connectionstring")
                    {
                        xNode.Attributes["connectionString"].Value = cs;
                    }
                }

                XmlNode dataNode = xmlDoc.SelectSingleNode("configuration/dataConfiguration");
                dataNode.Attributes["defaultDatabase"].Value =
                    "Connectionstring";
            }

            //Save the config file.
            xmlDoc.Save(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
        }
 
        /// <summary>
        /// Writes an Access connection string into the ConnectionstringAccess entry and makes that
        /// entry the default database. Unlike UpdateInstance it does not check that the entry
        /// exists: without it the strings stay unchanged, but the default is still switched and
        /// saved.
        /// </summary>
        public void UpdateInstancemdb(string mdbPath, string folderName)
        {
            xmlDoc = new XmlDocument();
            string cs = "";

            loadFromConfig(folderName);

            XmlNode node = xmlDoc.SelectSingleNode("configuration/connectionStrings");
            // Data Source is the second field, which ReadConfigValue reads back: splitting at ';'
            // and then '=' recovers the path.
            cs = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + mdbPath;
            foreach (XmlNode xNode in node)
            {
                if (xNode.Attributes?["name"]?.Value == "ConnectionstringAccess")
                {
                    xNode.Attributes["connectionString"].Value = cs;
                }
            }

            XmlNode dataNode = xmlDoc.SelectSingleNode("configuration/dataConfiguration");
            dataNode.Attributes["defaultDatabase"].Value = "ConnectionstringAccess";


            xmlDoc.Save(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");

        }

        /// <summary>
        /// Loads the config into xmlDoc, replacing whatever was there, and reports whether any
        /// connectionStrings child has the given name. A missing connectionStrings section throws,
        /// because foreach over null fails.
        /// </summary>
        public bool InstanceExists(string strKey, string foldername)
        {

            xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
            XmlNode node = xmlDoc.SelectSingleNode("configuration/connectionStrings");

            foreach (XmlNode xNode in node)
            {
                if (xNode.Attributes?["name"]?.Value == strKey)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the name attribute of each child of the first Services element in Services.Xml,
        /// in file order. If a child lacks that attribute the loop stops and the names gathered so
        /// far are returned, so the list can be partial. A missing file or Services element throws.
        /// </summary>
        public System.Collections.ArrayList GetServices()
        {
            XmlDocument cfgDoc = new XmlDocument();
            cfgDoc.XmlResolver = null;
            System.Collections.ArrayList ServList = new System.Collections.ArrayList();
            //Load the file containing the services
            cfgDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "Services.Xml");
            node = cfgDoc.SelectSingleNode("//Services");
            if (node == null)
            {
                throw new InvalidOperationException("Services section not found");

            }
            try
            {
                foreach (XmlNode xNode in node)
                {
                    ServList.Add(xNode.Attributes["name"].Value);
                }
                return ServList;
            }
            catch
            {
                return ServList;
            }
        }

        /// <summary>
        /// Parses the three known connection strings by field position into the public fields. Any
        /// parse error is swallowed, so fields set before the error keep their new values and the
        /// rest keep their old ones.
        /// </summary>
        public void ReadConfigValue(string mdbPath)
        {
            XmlDocument cfgDoc = new XmlDocument();
            loadConfigDoc(cfgDoc);
            node = cfgDoc.SelectSingleNode("configuration/connectionStrings");

            if (node == null)
            {
                throw new InvalidOperationException("connectionStrings section not found");

            }
            try
            {
                foreach (XmlNode xNode in node)
                {
                    if (xNode.Attributes?["name"]?.Value == "ConnectionstringAccess")
                    {
                        string[] arrayValues = xNode.Attributes["connectionString"].Value.Split(';');
                        // Index 1 is the Data Source field, so Provider=...;Data Source=p yields
                        // p.
                        string[] AccessPathVal = arrayValues[1].Split('=');
                        strAccessPath = AccessPathVal[1];
                    }
                    else if (xNode.Attributes?["name"]?.Value == "ConnectionStringServer") //Sql Server
                    {
                        string[] arrayValues = xNode.Attributes["connectionString"].Value.Split(';');

                        string[] ServerVal = arrayValues[0].Split('=');//Data Source
                        strSqlServerName = ServerVal[1];

                        string[] DBVal = arrayValues[1].Split('='); //Initial Catalog
                        strSqlDatabase = DBVal[1];

                        string[] SqlUserVal = arrayValues[2].Split('='); //User ID
                        strSqlUserId = SqlUserVal[1];

                        // Splitting with a limit of 2 keeps any '=' inside the password:
                        // Password=a=b gives a=b.
                        string[] SqlPassVal = arrayValues[3].Split(new char[] { '=' }, 2); //Password
                        strSqlPassword = SqlPassVal[1];

                        // The string written by UpdateInstance ends with ';', so Split leaves an
                        // empty last element. Index 4 is the integrated-security field, and it is
                        // read only when it holds '='.
                        string intsecurity = arrayValues[4]; //Integrated Security
                        string[] IntSecurityVal = intsecurity.Split('=');
                        if (intsecurity.Contains("="))
                        {
                            strIntSecurity = IntSecurityVal[1];
                        }
                    }
                    else if (xNode.Attributes?["name"]?.Value == "Connectionstring") //Windows Authentication
                    {
                        string[] arrayValues = xNode.Attributes["connectionString"].Value.Split(';');

                        string[] ServerVal = arrayValues[0].Split('=');//Data Source
                        strSqlWindowServerName = ServerVal[1];

                        string[] DBVal = arrayValues[1].Split('='); //Initial Catalog
                        strSqlWindowDatabase = DBVal[1];

                        // Position 2 matches the three-field string UpdateInstance writes for
                        // integrated security.
                        string[] Windowsintsecurity = arrayValues[2].Split('='); //Integrated Security
                        strWindowsIntSecurity = Windowsintsecurity[1];
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns the defaultDatabase attribute only when it names one of the three known
        /// connection strings; any other value, or a missing attribute, gives an empty string. A
        /// missing dataConfiguration element throws.
        /// </summary>
        public string ReadDefaultConnectionString()
        {
            string defaultDatabase = String.Empty;
            XmlDocument cfgDoc = new XmlDocument();
            loadConfigDoc(cfgDoc);
            XmlNode node = cfgDoc.SelectSingleNode("configuration/dataConfiguration");
            if (node == null)
            {
                throw new InvalidOperationException("connectionStrings section not found");
            }

            try
            {
                if (node.Attributes["defaultDatabase"].Value == "ConnectionstringAccess")
                {
                    defaultDatabase = node.Attributes["defaultDatabase"].Value;
                }
                else if (node.Attributes["defaultDatabase"].Value == "ConnectionStringServer")
                {
                    defaultDatabase = node.Attributes["defaultDatabase"].Value;
                }
                else if (node.Attributes["defaultDatabase"].Value == "Connectionstring")
                {
                    defaultDatabase = node.Attributes["defaultDatabase"].Value;
                }
            }
            catch
            {
            }
            return defaultDatabase;
        }

        /// <summary>
        /// Points the log4net appender's file value at ProcessService.log in the base directory,
        /// then saves. If that node or attribute is absent, the error is swallowed and the file is
        /// still re-saved unchanged.
        /// </summary>
        public void SetServicePath(string FolderName)
        {
            xmlDoc = new XmlDocument();
            string TraceValue = string.Empty;

            loadFromConfig(FolderName);

            XmlNode node1 = xmlDoc.SelectSingleNode("configuration/userSettings/log4net/appender/file");

            try
            {
                TraceValue = AppDomain.CurrentDomain.BaseDirectory +  "ProcessService.log";
                node1.Attributes["value"].Value = TraceValue;
            }
            catch
            {
            }

            xmlDoc.Save(AppDomain.CurrentDomain.BaseDirectory + "FENROTOR Process Monitor Service.exe.config");
        }

        /// <summary>
        /// Loads the service's XML configuration file from the application directory.
        /// </summary>
        /// <param name="cfgDoc">XML Document.</param>
        /// <returns>Returns the XML document.</returns>
        private XmlDocument loadConfigDoc(XmlDocument cfgDoc)
        {
            docName = "FENROTOR Process Monitor Service.exe.config";
            cfgDoc.XmlResolver = null;
            cfgDoc.Load(AppDomain.CurrentDomain.BaseDirectory + docName);
            return cfgDoc;
        }

        /// <summary>
        /// Saves the specifed XML document containing the config file to the path mentioned with the name in file name.
        /// </summary>
        /// <param name="cfgDoc">XML Configuration File as document</param>
        /// <param name="cfgDocPath">Path where file has to be saved</param>

        private void saveConfigDoc(XmlDocument cfgDoc, string cfgDocPath)
        {
            try
            {
                using (XmlTextWriter writer = new XmlTextWriter(cfgDocPath, null))
                {
                    writer.Formatting = Formatting.Indented;
                    cfgDoc.WriteTo(writer);
                    writer.Flush();
                    writer.Close();
                }
            }
            catch
            {
                throw;
            }
        }
    }
}
