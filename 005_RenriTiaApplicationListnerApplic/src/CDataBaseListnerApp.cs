/*
 * Listens for tag events and writes each tag as one row of a SQL Server table. LoadConfigFile
 * reads the database name, server, user and password from an XML file and joins them into the
 * connection string held in m_ConnectionStr. Start opens one SqlConnection from that string, every
 * later insert shares it, and Stop closes it. EvtDataHandler walks an array of TAGWrapper records,
 * fills in filter, reader, antenna, clock and tag fields, and hands each record to
 * InsertFilterEvtData. InsertFilterEvtData runs one parameterized INSERT in its own transaction.
 * Main drives the sequence from the console: construct, Start, wait for Enter, then Stop.
 */
using System;
using System.Xml;
using System.Data.SqlClient;
using System.Data;


using RenriTia.Core.GenericException;

namespace RenriTia.Application.ListnerApplication
{
	/// <summary>
	/// Summary description for CDataBaseListnerApp.
	/// </summary>
	/// 
	public class CDataBaseListnerApp : CListnerAppBase
	{
        /// <summary>
        /// Built by LoadConfigFile and null until then; a null value reaches SqlConnection
        /// unchanged, and Start's masking step then has no password to replace.
        /// </summary>
        private string m_ConnectionStr = null;
        /// <summary>
        /// Opened by Start and shared by every InsertFilterEvtData call; it stays null if Start
        /// never got this far, which the empty catch in Stop absorbs.
        /// </summary>
        private SqlConnection m_SqlConnection = null;

        public CDataBaseListnerApp()
		{
		}

        public 
            override string GetConfigFileName
        {
            get
            {
                // Each read also stores the fixed relative name in the inherited m_ConfigFileName,
                // so that field matches after any access.
                m_ConfigFileName = "DataBaseListnerApp.Config";
                return m_ConfigFileName;
            }
        }

        /// <summary>
        /// The caller must supply the document object, and loading the file overwrites whatever it
        /// held. All four settings must exist under DataBaseListnerAppSettings. A missing node
        /// makes SelectSingleNode return null and InnerText throw; the catch wraps this in
        /// GenericAppException and keeps the original as the inner exception.
        /// </summary>
        public override void LoadConfigFile(XmlDocument xDoc)
        {
            try
            {
                if (xDoc == null)
                    throw new GenericAppException("Invalid parsing object found for ConfigFile");

                xDoc.Load(GetConfigFileName);

                string sDBName = xDoc.SelectSingleNode(
                    "/ListnerAppConfig/DataBaseListnerAppSettings/DatabaseName"
                    ).InnerText;

                string sServer = xDoc.SelectSingleNode(
                    "/ListnerAppConfig/DataBaseListnerAppSettings/Server"
                    ).InnerText;

                string sUserID = xDoc.SelectSingleNode(
                    "/ListnerAppConfig/DataBaseListnerAppSettings/UserID"
                    ).InnerText;

                string sPassword = xDoc.SelectSingleNode(
                    "/ListnerAppConfig/DataBaseListnerAppSettings/Password"
                    ).InnerText;

                // With DatabaseName Tags, Server host, UserID u and Password p this yields
                // database=Tags;server=host;user id=u;password=p. Values are joined as they are,
                // and password comes last, which the masking in Start relies on.
                m_ConnectionStr = "database=" + sDBName + ";";
                m_ConnectionStr += "server=" + sServer + ";";
                m_ConnectionStr += "user id=" + sUserID + ";";
                m_ConnectionStr += "password=" + sPassword;
            }
            catch (Exception ex)
            {
                throw new GenericAppException(
                    string.Format("[CFileListnerApp::LoadConfigFile]: {0}", ex.Message),
                    ex
                    );
            }
        }

        private void InitConnection()
        {
            // Open throws if the string is malformed or the server cannot be reached; Start turns
            // that into its own exception.
            m_SqlConnection = new SqlConnection(m_ConnectionStr);
            m_SqlConnection.Open();

        }

        public override void Start()
        {
            // Base startup runs first; if it throws, no connection is attempted.
            base.Start();

            try
            {
                InitConnection();
            }
            catch(Exception ex)
            {
                // Hides the password before the string goes into the message: everything from the
                // last password= onward is replaced, so ...;user id=u;password=p becomes ...;user
                // id=u;password=*****. Only the original exception's message text is carried over,
                // not the exception itself.
                string sSafeConnStr = m_ConnectionStr;
                if (sSafeConnStr != null && sSafeConnStr.LastIndexOf("password=") >= 0)
                    sSafeConnStr = sSafeConnStr.Substring(0, sSafeConnStr.LastIndexOf("password=")) + "password=*****";

                throw new GenericAppException(
                    string.Format("[CDataBaseListnerApp::Start] Unable to create connection. {0}, {1}",
                    sSafeConnStr,
                    ex.Message)
                    );
            }
        }

        /// <summary>
        /// Inserts one row per tag. A failed insert is printed and the loop moves on to the next
        /// tag. Anything thrown outside the inserts, such as a null array, is printed by the outer
        /// catch, so no exception reaches the caller.
        /// </summary>
        public override void EvtDataHandler(TAGWrapper[] wsTags)
        {
            string sFilterID = string.Empty;
            string sFilterName = string.Empty;
            string sDate = string.Empty;
            string sTime = string.Empty;
            long lTicks = 0;

            string sTagSN = string.Empty;
            string sVendorName = string.Empty;
            string sTagName = string.Empty;
            string sTagDesc = string.Empty;
            byte[] bytesTagData = null;
            string xmlTagData = string.Empty;

            try
            {
                if (wsTags.Length < 0) return;

                sFilterID = string.Empty;
                sFilterName = string.Empty;
                sDate = string.Empty;
                sTime = string.Empty;
                lTicks = 0;

                foreach (TAGWrapper tWrap in wsTags)
                {
                    // The tag fields start empty for each tag; the filter fields change only when
                    // the incoming value is non-empty.
                    sTagSN = string.Empty;
                    sVendorName = string.Empty;
                    sTagName = string.Empty;
                    sTagDesc = string.Empty;
                    bytesTagData = null;
                    xmlTagData = string.Empty;

                    // Filter ID and name carry over between tags: a tag with an empty value reuses
                    // the one from the last earlier tag in this call that had a value, or stays
                    // empty if none has yet.
                    if ((tWrap.filterId != null) && (!tWrap.filterId.Equals(string.Empty)))
                        sFilterID = tWrap.filterId;

                    if ((tWrap.filterName != null) && (!tWrap.filterName.Equals(string.Empty)))
                        sFilterName = tWrap.filterName;

                    // Unlike the tag fields, reader and antenna values are taken without an empty
                    // check and passed on as they are.
                    string sReaderID = tWrap.readerId;
                    string sReaderName = tWrap.readerName;
                    string sAntennaID = tWrap.antennaId;
                    string sAntennaName = tWrap.antennaName;

                    // Day, month and hour parts are written without zero padding, so 7:05:09
                    // becomes 7:5:9; lTicks records the exact moment alongside these text fields.
                    sDate = DateTime.Now.Date.Day.ToString()
                                + "/"
                                + DateTime.Now.Date.Month.ToString()
                                + "/"
                                + DateTime.Now.Date.Year.ToString();

                    sTime = DateTime.Now.Hour.ToString()
                                + ":"
                                + DateTime.Now.Minute.ToString()
                                + ":"
                                + DateTime.Now.Second.ToString();

                    lTicks = DateTime.Now.Ticks;

                    //For each tag wrapper
                    if ((tWrap.tagSerialNo != null) && (tWrap.tagSerialNo.Length > 0))
                        sTagSN = tWrap.tagSerialNo;

                    if ((tWrap.vendorName != null) && (tWrap.vendorName.Length > 0))
                        sVendorName = tWrap.vendorName;

                    if ((tWrap.tagName != null) && (tWrap.tagName.Length > 0))
                        sTagName = tWrap.tagName;

                    if ((tWrap.description != null) && (tWrap.description.Length > 0))
                        sTagDesc = tWrap.description;

                    // An empty byte array leaves bytesTagData null, and InsertFilterEvtData then
                    // stores a single zero byte instead.
                    if ((tWrap.tagData != null) && (tWrap.tagData.Length > 0))
                        bytesTagData = tWrap.tagData;

                    if ((tWrap.tagDataXml != null) && (!tWrap.tagDataXml.Equals(string.Empty)))
                        xmlTagData = tWrap.tagDataXml;                    

                    try
                    {
                        // EPCTagURN comes straight from the wrapper, without the empty check the
                        // other tag fields get.
                        InsertFilterEvtData(
                            sFilterID, sFilterName,
                            sReaderID, sReaderName,
                            sAntennaID, sAntennaName,
                            sDate, sTime, lTicks,
                            sTagSN, sVendorName,
                            sTagName,sTagDesc,
                            bytesTagData, xmlTagData,tWrap.EPCTagURN);
                    }
                    catch(Exception ex)
                    {
                        Console.WriteLine(" Database operation failed " + ex.Message);
                    }
                }
            }
            catch(Exception ex)
            {
                Console.WriteLine( " Unknown Error " + ex.Message);
            }
        }

        /// <summary>
        /// Closes the shared connection after base shutdown. Errors in the close step, including a
        /// null connection when Start never opened one, are swallowed so they do not escape Stop.
        /// </summary>
        public override void Stop()
        {
            base.Stop ();
            try
            {
                if (m_SqlConnection.State != System.Data.ConnectionState.Closed)
                    m_SqlConnection.Close();
            }
            catch(Exception)
            { }

        }

        /// <summary>
        /// Writes one FilterEventData row in a transaction of its own on the shared connection. It
        /// throws GenericAppException on any failure, which EvtDataHandler catches for each tag
        /// separately.
        /// </summary>
        private void InsertFilterEvtData(
            string sFilterID, string sFilterName,
            string sReaderID, string sReaderName,
            string sAntennaID, string sAntennaName,
            string sDate,string sTime,long lTicks,
            string sTagSN,string sVendorName,
            string sTagName,string sTagDesc,
            byte[] bytesTagData,string xmlTagData,string sEPCTagURN
            )
        {
            // Set only after Commit returns; the finally block rolls back whenever it is still
            // false.
            bool isIntrnlTransaction = false;

            string sq = "INSERT INTO FilterEventData( FilterID, FilterName," +
                "ReaderID, ReaderName,AntennaID, AntennaName, Date, Time, Ticks," +
                " TagSN, VendorName, TagName, Description," +
                " TagDataBytes, TagDataXml,EPCTagURN)" +
                " VALUES (@sFilterID, @sFilterName, @sReaderID,@sReaderName,@sAntennaID,@sAntennaName,@sDate, @sTime, @lTicks," +
                " @sTagSN, @sVendorName, @sTagName, @sTagDesc, @bytesTagData, @xmlTagData,@sEPCTagURN)";

            SqlCommand sqCommand = null;

            try
            {
                sqCommand = new SqlCommand(sq, m_SqlConnection);                
            }
            catch (Exception)
            { 
                throw new GenericAppException(                    
                    "[CDataBaseListnerApp::InsertFilterEvtData] null Sqlcommand found.");
            }


            try
            {
                // Requires Start to have opened the connection; a missing or closed one is
                // reported before any parameter is built.
                if (m_SqlConnection == null ||
                    m_SqlConnection.State != System.Data.ConnectionState.Open) 
                    throw new GenericAppException("[CDataBaseListnerApp::InsertFilterEvtData] Null SqlConnection found.");

                sqCommand.CommandType = CommandType.Text;

                // The declared sizes cap the values sent; for example, a tag serial number goes
                // through a 30-character VarChar parameter and a description through a
                // 50-character one.
                sqCommand.Parameters.Add("@sFilterID", SqlDbType.VarChar, 50).Value = sFilterID;
                sqCommand.Parameters.Add("@sFilterName", SqlDbType.VarChar, 100).Value = sFilterName;                
                sqCommand.Parameters.Add("@sReaderID", SqlDbType.VarChar, 50).Value = sReaderID;
                sqCommand.Parameters.Add("@sReaderName", SqlDbType.VarChar, 100).Value = sReaderName;                
                sqCommand.Parameters.Add("@sAntennaID", SqlDbType.VarChar, 50).Value = sAntennaID;
                sqCommand.Parameters.Add("@sAntennaName", SqlDbType.VarChar, 100).Value = sAntennaName;                
                sqCommand.Parameters.Add("@sDate", SqlDbType.VarChar, 15).Value = sDate;
                sqCommand.Parameters.Add("@sTime", SqlDbType.VarChar, 15).Value = sTime;
                sqCommand.Parameters.Add("@lTicks", SqlDbType.BigInt, 8).Value = lTicks;
                sqCommand.Parameters.Add("@sTagSN", SqlDbType.VarChar, 30).Value = sTagSN;
                sqCommand.Parameters.Add("@sVendorName", SqlDbType.VarChar, 30).Value = sVendorName;
                sqCommand.Parameters.Add("@sTagName", SqlDbType.VarChar, 30).Value = sTagName;                
                sqCommand.Parameters.Add("@sTagDesc", SqlDbType.VarChar, 50).Value = sTagDesc;
                sqCommand.Parameters.Add("@sEPCTagURN", SqlDbType.VarChar, 100).Value = sEPCTagURN;
                // A null payload becomes a one-byte zero array, so the binary parameter always
                // carries a value.
                if (bytesTagData == null)
                    sqCommand.Parameters.Add("@bytesTagData", SqlDbType.Binary, 110).Value = new byte[1];
                else
                    sqCommand.Parameters.Add(
                        "@bytesTagData", SqlDbType.Binary, 110).Value = bytesTagData;

                sqCommand.Parameters.Add("@xmlTagData", SqlDbType.VarChar, 1000).Value = xmlTagData;
                
                // Each row is its own unit of work. If ExecuteNonQuery throws, Commit is skipped,
                // the flag stays false, and the finally block rolls back.
                sqCommand.Transaction = m_SqlConnection.BeginTransaction();
                sqCommand.ExecuteNonQuery();
                sqCommand.Transaction.Commit();

                isIntrnlTransaction = true;
            }
            catch (SqlException sqlEx)
            {
                // A missing table is named as such; every other SQL error goes on with its message,
                // and the caller reports the row as failed.
                if (sqlEx.Message.Trim().StartsWith("Invalid object name"))
                    throw new GenericAppException(
                        string.Format("[CDataBaseListnerApp::InsertFilterEvtData] Table Name specified is not found. {0}", sqlEx.Message)
                        );
                throw new GenericAppException(
                    string.Format("[CDataBaseListnerApp::InsertFilterEvtData] {0}", sqlEx.Message));
            }
            catch (Exception ex)
            {
                throw new GenericAppException(
                    string.Format(
                    "[CDataBaseListnerApp::InsertFilterEvtData] Unknown Exception. {0} ",
                    ex.Message)
                    );
            }
            finally
            {
                try
                {
                    // If the failure came before BeginTransaction, Transaction is null and this
                    // line throws. The empty catch absorbs that, as well as a rollback on a broken
                    // connection, so the exception already being thrown is the one that leaves.
                    if (!isIntrnlTransaction) sqCommand.Transaction.Rollback();
                }
                catch (Exception)
                { }
            }
        }


		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		/// 
        [STAThread]
		static void Main(string[] args)
		{
            // An exception from construction, Start or Stop skips the remaining steps and only its
            // message is printed. Either way the program waits for a second Enter before it exits.
            try
            {
                Console.Write("\n\nStarting  DataBaseListner object.....");
                CListnerAppBase listnerObj =
                    new CDataBaseListnerApp();
                Console.WriteLine("DONE.");

                Console.Write("Calling 'Start'....");
                listnerObj.Start();
                Console.WriteLine("STARTED.");

                Console.WriteLine("\n\nPress enter to Stop.");
                Console.ReadLine();

                Console.Write("Stopping....");

                listnerObj.Stop();
                Console.WriteLine("STOPPED.");
            }
            catch (Exception ex)
            {
                Console.WriteLine();
                Console.WriteLine(ex.Message);
            }
            Console.WriteLine("\n\nPress enter to Terminate.");
            Console.ReadLine();
		}
	}
}
