/*
 * Connects over .NET Remoting TCP to one or more RFID servers, lists the EMS readers they report,
 * lets the user pick one, and runs a single command on it. Main fixes the order of steps. The
 * constructor resolves the config path, and ConnectServers fills readerFactoryList with server
 * proxies and readerList with their readers. ConnectReader stores the chosen reader in the reader
 * field, and Execute picks a command method by that reader's interface. Each step depends on the
 * shared fields the previous one filled, and most errors are printed before waiting for Enter.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Remoting.Channels.Http;
using System.Configuration;
using RenriTia.RFID.EMS;
using RenriTia.RFID;

namespace EMSGatewayExample
{
    /// <summary>
    /// Per-reader record kept as a value in readerList: the server that reported the reader, the
    /// proxy used to reach it, and the vendor and model shown in the selection menu.
    /// </summary>
    internal struct ReaderServerInfo
    {
        /// <summary>
        /// Host the reader was found on; it is also the key of that server's entry in
        /// readerFactoryList.
        /// </summary>
        public string hostName;
        /// <summary>
        /// Remote factory proxy; status, info and reader lookups for this reader go through it.
        /// </summary>
        public RenriTia.RFID.IRFIDReaderFactory readerFactory;
        public string vendorName;
        public string modelName;

        public ReaderServerInfo(string hostName, RenriTia.RFID.IRFIDReaderFactory readerFactory, string vendorName, string modelName)
        {
            this.hostName = hostName;
            this.readerFactory = readerFactory;
            this.vendorName = vendorName;
            this.modelName = modelName;
        }
    }
    class EMSGWTransact
    {
        /// <summary>
        /// Server factory proxies keyed by host name and filled by GetFactory; a second server with
        /// the same host name replaces the first entry.
        /// </summary>
        SortedList readerFactoryList = new SortedList();
        /// <summary>
        /// Reader IDs mapped to ReaderServerInfo values from all servers. Because it is sorted by
        /// key, it fixes the menu order that SelectReader's numbers refer to. If two servers report
        /// the same reader ID, the one processed later wins.
        /// </summary>
        SortedList readerList = new SortedList();
        string serverConfigFileName = "RFIDServersExample1.Config";
        /// <summary>
        /// Set only by ConnectReader once an EMS reader is chosen, and read by Execute and the
        /// command methods; it stays null if no reader was connected.
        /// </summary>
        private RenriTia.RFID.EMS.IEMSReader reader = null;
        /// <summary>
        /// ID chosen in SelectReader; an empty string means no reader was chosen, either through
        /// Exit or because there were no readers.
        /// </summary>
        string selectedReaderId = "";
        /// <summary>
        /// XPath that selects every Server element under the root RFIDServersConfig element of the
        /// config file.
        /// </summary>
        private const string SERVER = "/RFIDServersConfig/Server";

        public EMSGWTransact()
        {
            // Makes the config path absolute under the application's base directory, adding a
            // backslash if one is missing, so a base of bin gives bin\RFIDServersExample1.Config.
            String AppPath = AppDomain.CurrentDomain.BaseDirectory;
            if (!AppPath.EndsWith("\\"))
                AppPath = AppPath + "\\";

            serverConfigFileName = AppPath + serverConfigFileName;
        }
        /// <summary>
        /// Returns the reader IDs in readerList's sorted order, or null rather than an empty array
        /// when there are none. SelectReader relies on this order matching the numbers it prints.
        /// </summary>
        private string[] GetReaders()
        {
            if (readerList.Keys.Count <= 0)
                return null;

            string[] readers = new string[readerList.Keys.Count];
            readerList.Keys.CopyTo(readers, 0);
            return readers;
        }

        /// <summary>
        /// Asks each reader's own server whether the reader is active and returns a table of reader
        /// ID to bool, or null when there are no readers. A remote call that throws is not caught
        /// here; the exception travels up through SelectReader to ConnectReader's catch.
        /// </summary>
        private Hashtable GetReaderStatus()
        {
            if (readerList.Keys.Count <= 0)
                return null;


            Hashtable readerStatuses = new Hashtable();
            string selectedReaderId;
            RenriTia.RFID.IRFIDReaderFactory readerFactory;
            bool status;

            foreach (DictionaryEntry reader in readerList)
            {
                selectedReaderId = (string)reader.Key;
                readerFactory = ((ReaderServerInfo)reader.Value).readerFactory;
                status = false;
                readerFactory.GetReaderStatus(selectedReaderId, out status);
                // The keys match readerList's keys, so SelectReader's lookup for each listed
                // reader finds a value to unbox as bool.
                readerStatuses[selectedReaderId] = status;
            }
            return readerStatuses;
        }
        /// <summary>
        /// Shows a numbered menu of readers with vendor, model, status and host, plus a final Exit
        /// entry, and repeats it until a valid number is entered. Returns true only when a reader
        /// was picked. With three readers, entering 2 picks readers[1]. Entering 4 (Exit), or
        /// having no readers at all, leaves selectedReaderId empty and returns false.
        /// </summary>
        private bool SelectReader()
        {
            // Cleared first so that a choice from an earlier ConnectReader pass cannot carry into
            // this one.
            selectedReaderId = "";
            Console.WriteLine("Connecting to RFID Servers...");
            // Status is fetched once before the loop, so a redisplayed menu shows the same Active
            // and Inactive marks.
            Hashtable readerStatuses = GetReaderStatus();
            string[] readers = GetReaders();

            if (readers == null || readers.Length == 0)
            {
                Console.WriteLine("No provisioned readers available.\nGoto RFID Admin Console to provision a reader.");
                Console.WriteLine();
                Console.WriteLine("Press any key to continue...");
                Console.ReadLine();
            }
            else
            {
                bool validSelection = false;

                do
                {
                    Console.WriteLine("Available readers are : ");
                    Console.WriteLine();
                    int selectionNo = 0;
                    foreach (string reader in readers)
                    {
                        Console.Write(++selectionNo + ". " + reader);
                        string vendorName = ((ReaderServerInfo)readerList[reader]).vendorName;
                        string modelName = ((ReaderServerInfo)readerList[reader]).modelName;
                        Console.Write("\t[" + vendorName + "]");
                        Console.Write("\t[" + modelName + "]");
                        if ((bool)readerStatuses[reader])
                            Console.Write("\t[Active]");
                        else
                            Console.Write("\t[Inactive]");


                        string hostName = ((ReaderServerInfo)readerList[reader]).hostName;
                        Console.WriteLine("\t[" + hostName + "]");
                        Console.WriteLine();
                    }
                    Console.Write(++selectionNo + ". Exit");
                    Console.WriteLine();
                    Console.WriteLine();
                    Console.Write("Select a reader (1 - {0}) : ", readers.Length);
                    selectedReaderId = "";

                    int _selectedReaderIndex = 0;
                    // The assignment inside the condition records whether the input was valid.
                    // Blank or invalid entries keep the loop going, while any number from 1 to
                    // readers.Length + 1 ends it.
                    if (validSelection = GetIntInput(out _selectedReaderIndex, 1, readers.Length + 1))
                    {
                        // Only numbers up to readers.Length map to a reader; the number above them
                        // is Exit and leaves the ID empty.
                        if (_selectedReaderIndex <= readers.Length)
                            selectedReaderId = readers[_selectedReaderIndex - 1];
                    }
                }
                while (validSelection == false);
            }
            if (selectedReaderId.Equals(string.Empty))
                return false;
            return true;
        }
        /// <summary>
        /// Reads one line and parses it as an integer in [min, max]. Blank input returns false
        /// silently. A non-number or an out-of-range value prints a message and waits for another
        /// line before returning false. For example, with min 1 and max 4, " 3 " gives 3, while "0"
        /// and "x" are rejected.
        /// </summary>
        private bool GetIntInput(out int selInt, int min, int max)
        {
            selInt = 0;
            string str = Console.ReadLine();

            if (str != null)
            {
                str = str.Trim();

                if (str == "")
                    return false;

                if (!int.TryParse(str, out selInt) || selInt > max || selInt < min)
                {
                    Console.WriteLine("Invalid input.");
                    Console.ReadLine();
                    return false;
                }
            }
            else
                selInt = max; // the end of the input picks the last choice, Exit
            return true;
        }

        /// <summary>
        /// Runs ReadControllerStatusList on a gateway reader with an empty parameter table and
        /// prints the formatted response. Execute calls this only after confirming that the reader
        /// implements IEMSReaderGWY01, so the cast holds. Any exception is printed, and the finally
        /// block always pauses for Enter.
        /// </summary>
        private void ExecuteGatewayCommand()
        {
            try
            {

                Hashtable inParams = new Hashtable();
                Hashtable outParams = null;

                Console.WriteLine();
                Console.WriteLine("Executing command ReadControllerStatusList - " + reader.ReaderId + "[GWY-01-TCP-01]");
                Console.WriteLine();

                ((IEMSReaderGWY01)reader).ReadControllerStatusList(inParams, out outParams);

                string output = reader.DisplayCmdParameters("Response : ", outParams);
                Console.WriteLine(output);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
            finally
            {
                Console.WriteLine("Press any key to continue...");
                Console.ReadLine();
            }
        }

        /// <summary>
        /// Builds a BlockRead parameter table with access password, memory bank and read length,
        /// prints it, sends it to the 232 reader and prints the response. The 422 and 485 methods
        /// follow the same steps against their own interfaces.
        /// </summary>
        private void ExecuteHF0405_232Command()
        {

            try
            {
                Hashtable inParams = new Hashtable();
                Hashtable outParams = null;
                inParams[EMSInParamOpCode.AccessPassword] = 0x01;
                inParams[EMSInParamOpCode.ReadMemoryBank] = 0x03;
                inParams[EMSInParamOpCode.ReadLength] = 2000;

                Console.WriteLine();
                Console.WriteLine("Executing command BlockRead - " + reader.ReaderId + " [HF-0405-232-01]");
                Console.WriteLine();

                string output = reader.DisplayCmdParameters("Command  :  BlockRead ", inParams);
                Console.WriteLine(output);
                Console.WriteLine();

                ((IEMSReaderHF0405_232)reader).BlockRead(inParams, out outParams);

                string response = reader.DisplayCmdParameters("Response : ", outParams);
                Console.WriteLine(response);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
            finally
            {
                Console.WriteLine("Press any key to continue...");
                Console.ReadLine();
            }

        }

        /// <summary>
        /// Same BlockRead sequence as the 232 variant, with the reader cast to IEMSReaderHF0405_422
        /// after Execute has checked that type.
        /// </summary>
        private void ExecuteHF0405_422Command()
        {

            try
            {
                Hashtable inParams = new Hashtable();
                Hashtable outParams = null;
                inParams[EMSInParamOpCode.AccessPassword] = 0x01;
                inParams[EMSInParamOpCode.ReadMemoryBank] = 0x03;
                inParams[EMSInParamOpCode.ReadLength] = 2000;

                Console.WriteLine();
                Console.WriteLine("Executing command BlockRead - " + reader.ReaderId + " [HF-0405-422-01]");
                Console.WriteLine();

                string output = reader.DisplayCmdParameters("Command  :  BlockRead ", inParams);
                Console.WriteLine(output);
                Console.WriteLine();

                ((IEMSReaderHF0405_422)reader).BlockRead(inParams, out outParams);


                string response = reader.DisplayCmdParameters("Response : ", outParams);
                Console.WriteLine(response);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
            finally
            {
                Console.WriteLine("Press any key to continue...");
                Console.ReadLine();
            }

        }

        /// <summary>
        /// Same BlockRead sequence again, cast to IEMSReaderHF0405_485 once Execute has matched
        /// that interface.
        /// </summary>
        private void ExecuteHF0405_485Command()
        {

            try
            {
                Hashtable inParams = new Hashtable();
                Hashtable outParams = null;
                inParams[EMSInParamOpCode.AccessPassword] = 0x01;
                inParams[EMSInParamOpCode.ReadMemoryBank] = 0x03;
                inParams[EMSInParamOpCode.ReadLength] = 2000;

                Console.WriteLine();
                Console.WriteLine("Executing command BlockRead - " + reader.ReaderId + " [HF-0405-485-01]");
                Console.WriteLine();

                string output = reader.DisplayCmdParameters("Command  :  BlockRead ", inParams);
                Console.WriteLine(output);
                Console.WriteLine();

                ((IEMSReaderHF0405_485)reader).BlockRead(inParams, out outParams);

                string response = reader.DisplayCmdParameters("Response : ", outParams);
                Console.WriteLine(response);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
            finally
            {
                Console.WriteLine("Press any key to continue...");
                Console.ReadLine();
            }
        }

        /// <summary>
        /// Builds factory proxies from each Server element with attributes in the config file, or
        /// from appSettings when the file is absent. It then asks every connected factory for its
        /// EMS readers to fill readerList. If a factory's listing or info call throws, that factory
        /// is skipped silently, and any of its readers added before the failure remain. Throws when
        /// no reader of the type was found; Main catches this and stops.
        /// </summary>
        public void ConnectServers()
        {
            // Becomes false once any server fails to connect; it stays true when every attempt
            // succeeds or when the file lists no servers.
            bool anyFactoryCreated = true;

            if (File.Exists(serverConfigFileName))
            {
                XPathDocument xpathdoc = new XPathDocument(serverConfigFileName, XmlSpace.Preserve);
                XPathNavigator navigator = xpathdoc.CreateNavigator();
                XPathNodeIterator nodeIter = navigator.Select(SERVER);
                // Server elements without attributes are ignored; each of the others is handed to
                // GetFactory as the iterator positioned on it.
                while (nodeIter.MoveNext())
                    if (nodeIter.Current.HasAttributes)
                        if (!GetFactory(nodeIter))
                            anyFactoryCreated = false;
            }
            else
                if (!GetFactory(null))
                    anyFactoryCreated = false;

            string readerType = "EMS";
            RenriTia.RFID.IRFIDReaderFactory readerFactory = null;

            foreach (DictionaryEntry readerFact in readerFactoryList)
            {
                readerFactory = (RenriTia.RFID.IRFIDReaderFactory)readerFact.Value;
                string[] readers = null;
                try
                {
                    readers = readerFactory.GetReaders(readerType);
                    foreach (string readerId in readers)
                    {
                        RenriTia.RFID.ReaderInfo readerInfo;
                        readerFactory.GetReaderInfo(readerId, out readerInfo);
                        readerList[readerId] = new ReaderServerInfo((string)readerFact.Key, readerFactory, readerInfo.VendorName, readerInfo.ModelName);
                    }
                }
                catch
                { }
            }
            if (readerList.Count <= 0)
                throw new Exception("There is no provisioned reader of type " + readerType);

            if (!anyFactoryCreated && readerFactoryList.Count <= 0)
                throw new Exception("Currently no RFID server is reachable." +
                    "Please make sure that the service on the host is running.");
        }

        /// <summary>
        /// Connects to one RFID server described by the iterator's current Server element, or by
        /// the Protocol, HostName, RemotePort, URI and HostPort appSettings when the iterator is
        /// null. It registers a local TCP channel, builds a proxy for the remote factory and keeps
        /// the proxy only if a test call succeeds. Returns false on any failure. An error before
        /// the test call, such as a HostPort that is not a number, is printed and then waits for
        /// Enter.
        /// </summary>
        public bool GetFactory(XPathNodeIterator xpathIter)
        {
            try
            {
                string protocol = "";
                string hostName = "";
                string remotePort = "";
                string uri = "";
                string hostPort = "";

                if (xpathIter == null)
                {
                    protocol = ConfigurationSettings.AppSettings["Protocol"];
                    hostName = ConfigurationSettings.AppSettings["HostName"];
                    remotePort = ConfigurationSettings.AppSettings["RemotePort"];
                    uri = ConfigurationSettings.AppSettings["URI"];
                    hostPort = ConfigurationSettings.AppSettings["HostPort"];
                }
                else
                {
                    // GetAttribute returns an empty string for a missing attribute, so an absent
                    // value flows into the URL or the port conversion rather than arriving as
                    // null.
                    protocol = xpathIter.Current.GetAttribute("Protocol", "");
                    hostName = xpathIter.Current.GetAttribute("HostName", "");
                    remotePort = xpathIter.Current.GetAttribute("RemotePort", "");
                    uri = xpathIter.Current.GetAttribute("URI", "");
                    hostPort = xpathIter.Current.GetAttribute("HostPort", "");
                }
                Console.WriteLine("Connecting to RFID Server - " + hostName + "...");
                BinaryClientFormatterSinkProvider clientProv = null;
                // The low type filter level is set both on the server sink and in the channel
                // properties. The channel listens on HostPort and is named by that port string.
                BinaryServerFormatterSinkProvider serverProv = new BinaryServerFormatterSinkProvider();
                serverProv.TypeFilterLevel = TypeFilterLevel.Low;
                IDictionary props = new Hashtable();
                props["port"] = Convert.ToInt32(hostPort);
                props["typeFilterLevel"] = TypeFilterLevel.Low;
                props["name"] = hostPort;

                TcpChannel tcpChannel = new TcpChannel(props, clientProv, serverProv);
                ChannelServices.RegisterChannel(tcpChannel);

                string connectToUrl;
                connectToUrl = protocol + "://" + hostName + ":" + remotePort + "/" + uri;

                // Activator.GetObject only creates a proxy without contacting the server, so
                // whether the server is reachable is unknown until the first call.
                RenriTia.RFID.IRFIDReaderFactory readerFactory = (RenriTia.RFID.IRFIDReaderFactory)Activator.GetObject(
                    typeof(RenriTia.RFID.IRFIDReaderFactory),
                    connectToUrl);

                try
                {
                    // This is the first round trip. Its result is discarded and it serves only as
                    // a connectivity probe; success stores the proxy under the host name.
                    readerFactory.GetReaders();
                    readerFactoryList[hostName] = readerFactory;
                    Console.WriteLine("Successfully connected to " + hostName);
                    Console.WriteLine();
                    return true;
                }
                catch
                {
                    Console.WriteLine("Failed to connect to " + hostName);
                    Console.WriteLine();
                    return false;
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
                Console.ReadLine();
                return false;
            }

        }

        /// <summary>
        /// Repeats SelectReader until the user picks an EMS reader or exits, storing the chosen
        /// reader in the reader field. A non-EMS choice prints a message, waits for Enter and shows
        /// the menu again. Returns false on Exit or on any exception, including remote failures
        /// while fetching statuses or the reader, after printing the message.
        /// </summary>
        public bool ConnectReader()
        {
            try
            {
                while (true)
                {
                    if (!SelectReader())
                        return false;

                    Console.WriteLine("Connecting to the reader : " + selectedReaderId);
                    // The reader is requested from the same server proxy that listed it.
                    RenriTia.RFID.IRFIDReaderFactory readerFactory = ((ReaderServerInfo)readerList[selectedReaderId]).readerFactory;
                    RenriTia.RFID.IRFIDReader selReader = readerFactory.GetRFIDReader(selectedReaderId);

                    if (!(selReader is RenriTia.RFID.EMS.IEMSReader))
                    {
                        Console.WriteLine("Selected reader {0} isnot an EMS reader.", selectedReaderId);
                        Console.WriteLine("Please select an EMS reader.");
                        Console.ReadLine();
                    }
                    else
                    {
                        reader = (RenriTia.RFID.EMS.IEMSReader)selReader;
                        Console.WriteLine("Successfully connected to the reader : " + selectedReaderId);
                        Console.WriteLine();
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("Unable to connect to the reader : " + selectedReaderId);
                Console.WriteLine(e.Message);
                Console.WriteLine("Press any key to continue...");
                Console.ReadLine();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Dispatches on the connected reader's interface, testing the gateway type first and then
        /// the three HF-0405 variants; the first match runs. A reader that matches none of them,
        /// including a null reader, throws, and Main prints the message.
        /// </summary>
        public void Execute()
        {
            if (reader is IEMSReaderGWY01)
                ExecuteGatewayCommand();
            else if (reader is IEMSReaderHF0405_232)
                ExecuteHF0405_232Command();
            else if (reader is IEMSReaderHF0405_422)
                ExecuteHF0405_422Command();
            else if (reader is IEMSReaderHF0405_485)
                ExecuteHF0405_485Command();
            else
                throw new Exception("Please select a reader of type - GWY-01-TCP-01/HF-0405-232-01/HF-0405-422-01/HF-0405-485-01");

        }
        /// <summary>
        /// Runs the steps in their required order: servers first so that readerList is filled, then
        /// reader selection, then the command only if a reader was connected. Any exception from
        /// the constructor, ConnectServers or Execute is printed, and the program waits for Enter
        /// before ending.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            try
            {
                EMSGWTransact transact = new EMSGWTransact();
                transact.ConnectServers();

                if (transact.ConnectReader())
                    transact.Execute();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
                Console.WriteLine("Press any key ...");
                Console.ReadLine();
                return;
            }

        }
    }
}
