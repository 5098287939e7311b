/*
 * Wraps one RFID reader object together with its identity, host and configuration strings, and
 * links it to the rest of the program. ConnectReader gets the reader from a factory and fills the
 * descriptive fields. RegisterEvents attaches a wrapped HandlerOne to the reader's event chains,
 * and HandlerOne passes each event on to whoever subscribed through lEventHandler. getCommands,
 * GetCommandParameters and GetParamInput all index the same command table returned by the reader,
 * so a position taken from getCommands names the same command in the other two. DeleteNodes
 * removes this reader's child nodes from the global node list and the reader table.
 */
using System;
using System.Runtime.CompilerServices;
using System.Collections.Generic;
namespace ReaderManager
{
	/// <summary>
	/// Summary description for GateWay.
	/// </summary>
	public class GateWay
	{
        /// <summary>
        /// GetParamInput, GetCommandParameters and getCommands use this directly, so it must be set
        /// before they are called; ToString and the event methods check it for null.
        /// </summary>
        private RenriTia.RFID.IRFIDReader mGateWay = null;
        private string sGatewayID, sGatewayName, sHostIP, sHostPort, sVendor, sModel;
        /// <summary>
        /// Holds the configuration XML text; ConnectReader replaces it with the string it gave the
        /// factory.
        /// </summary>
        private string config = "";
        private string sABXProtocol;

        /// <summary>
        /// Static, so HandlerOne serialises event delivery across every GateWay instance, not just
        /// this one.
        /// </summary>
        private static object displayLockObject = new object();
        private IAsyncResult ar = null;
        /// <summary>
        /// Keeps the wrapper created in RegisterReaderEvents so that UnregisterReaderEvents can
        /// pass the same object to both remove calls.
        /// </summary>
        private RenriTia.RFID.RFIDReaderEventHandler readerEventHandler = null;
        /// <summary>
        /// Set after RegisterEvents attaches handlers; RegisterEvents uses it to detach the earlier
        /// wrapper before adding a new one.
        /// </summary>
        bool readerEventStatus = false;
        private LocalEventHandler handler;

        public delegate void LocalEventHandler(RenriTia.RFID.RFIDReaderEventArgs args);
        public delegate void RFIDReaderExecuteDelegate(RenriTia.RFID.RFIDCommandOpCode iCmdCode, System.Collections.Hashtable objInHashtable, out System.Collections.Hashtable objOutHashtable);

        #region Constructor Region
        public GateWay()
		{
		}
        /// <summary>
        /// Takes a reader built elsewhere; name, host, vendor and model stay null until they are
        /// set through their properties.
        /// </summary>
        public GateWay(RenriTia.RFID.IRFIDReader Gateway, string GatewayID, string ConfigXml)
        {
            config = ConfigXml;
            mGateWay = Gateway;
            sGatewayID = GatewayID;
        }
        #endregion

        #region Property Region
        public RenriTia.RFID.IRFIDReader Reader
        {
            get
            {
                return this.mGateWay;
            }
            set
            {
                this.mGateWay = value;
            }
        }
        public string ConfigXml
        {
            get
            {
                return this.config;
            }
            set
            {
                config = value;
            }
        }
        public string ReaderID
        {
            get
            {
                return this.sGatewayID;
            }
            set
            {
                this.sGatewayID = value;
            }

        }
        public string ReaderName
        {
            get
            {
                return this.sGatewayName;
            }
            set
            {
                this.sGatewayName = value;
            }
        }
        public string HostIP
        {
            get
            {
                return this.sHostIP;
            }
            set
            {
                this.sHostIP = value;
            }
        }
        public string HostPort
        {
            get
            {
                return this.sHostPort;
            }
            set
            {
                this.sHostPort = value;
            }

        }
        public string Model
        {
            get
            {
                return this.sModel;
            }
            set
            {
                this.sModel = value;
            }
        }
        public RenriTia.RFID.IRFIDReader Parent
        {
            get
            { 
                return null;
            }
            set
            {

            }
        }
        public string Vendor
        {
            get
            {
                return this.sVendor;
            }
            set
            {
                this.sVendor = value;
            }

        }
        public string ABXProtocol
        {
            get
            {
                return this.sABXProtocol;
            }
            set
            {
                this.sABXProtocol = value;
            }

        }
        #endregion

        #region Other Methods
        /// <summary>
        /// The connected state depends only on mGateWay; fields that were never set are
        /// concatenated as empty text.
        /// </summary>
        public override string ToString()
        {
            if (this.mGateWay != null)
            {
                return this.sGatewayName + "(" + this.sGatewayID + ") connected at " + this.sHostIP + " (" + this.sHostPort + ").";
            }
            else
                return "No gateway connected!";
        }
        /// <summary>
        /// fs is the reader configuration text, UTF-8 encoded into a memory stream for the factory.
        /// On success the model, vendor, config and ID are stored, and the name becomes model, " -
        /// ", ID; for example, model M and ID 7 give "M - 7". A null reader or any factory error
        /// reaches the caller as a plain Exception that carries only the original message.
        /// </summary>
        public bool ConnectReader(RenriTia.RFID.IRFIDReaderFactory readerFactory, string ReaderID, string Vendor, string Model, string fs, string GatewayID)
        {

            System.Text.UTF8Encoding enc = new System.Text.UTF8Encoding();
            // The stream is disposed when this block ends, so it is available to the factory only
            // during GetOrCreateReader.
            using (System.IO.MemoryStream mStream = new System.IO.MemoryStream(enc.GetBytes(fs)))
            {
                try
                {

                    RenriTia.RFID.IRFIDReader newRdr = readerFactory.GetOrCreateReader(ReaderID, Vendor, Model, mStream);
                    if (newRdr != null)
                    {
                        this.mGateWay = newRdr;
                        this.sModel = Model;
                        this.sVendor = Vendor;
                        this.config = fs;
                        this.sGatewayID = ReaderID;
                        this.sGatewayName = this.sModel + " - " + this.sGatewayID;
                        return true;
                    }
                    else
                        throw new FailedToConnectExcepton("Failed to connect gateway");
                }
                catch (Exception e)
                {
                    
                    // Rewraps both factory exceptions and the connect failure above, so callers
                    // see the message but not the original exception type.
                    throw new Exception(e.Message);

                }
            }
            
        }
        /// <summary>
        /// Shuts the reader down before deleting it from the factory, using the ID given rather
        /// than this object's fields; always returns true.
        /// </summary>
        public bool DisconnectReader(RenriTia.RFID.IRFIDReaderFactory readerFactory, string ReaderID)
        {
            readerFactory.ShutdownReader(ReaderID);
            readerFactory.DeleteReader(ReaderID);
            return true;
        }
        /// <summary>
        /// Removes every node in the global node list whose Parent is this reader, together with
        /// its entry in the reader hash, keyed by ReaderID.
        /// </summary>
        public void DeleteNodes()
        {
            ReaderNode thisNode = new ReaderNode();
            for (int i = 0; i < GlobalParam.nodeArray.Count; i++)
            {
                thisNode = GlobalParam.nodeArray[i];
                if (thisNode.Parent == this.mGateWay)
                {
                    GlobalParam.nodeArray.RemoveNode(i);
                    GlobalParam.objHashReader.Remove(thisNode.ReaderID);
                    // Steps back so index i is examined again after the removal, as needed when
                    // removing by index moves later nodes down.
                    i--;
                }
            }
        }
        /// <summary>
        /// Detaches the stored wrapper from both the standard and the custom event chain and clears
        /// it; returns false and does nothing when no reader is set.
        /// </summary>
        private bool UnregisterReaderEvents()
        {
            if (this.mGateWay != null)
            {
                this.mGateWay.RemoveReaderEventReceivedNextHandler(readerEventHandler);
                ((RenriTia.RFID.EMS.IEMSReader)this.mGateWay).RemoveCustomReaderEventReceivedNextHandler(readerEventHandler);
                readerEventHandler = null;
                return true;
            }
            else
                return false;
        }

        /// <summary>
        /// Creates a fresh wrapper around HandlerOne and adds it to both event chains; the cast
        /// requires the reader to implement IEMSReader as well, or it throws InvalidCastException.
        /// </summary>
        private bool RegisterReaderEvents()
        {
            if (this.mGateWay != null)
            {
                readerEventHandler = RenriTia.RFID.EventWrapper.Create(new RenriTia.RFID.RFIDReaderEventHandler(HandlerOne));
                this.mGateWay.AddReaderEventReceivedNextHandler(readerEventHandler);
                ((RenriTia.RFID.EMS.IEMSReader)this.mGateWay).AddCustomReaderEventReceivedNextHandler(readerEventHandler);
                return true;
            }
            else
                return false;

        }

        /// <summary>
        /// Builds the input table for one command. paramSelectedCommandId indexes the reader's
        /// command list, and each string is converted by the ParameterInfo entry at the same
        /// position and stored under that parameter's OpCode. Types other than those tested below
        /// are left out of the table.
        /// </summary>
        private System.Collections.Hashtable GetParamInput(int paramSelectedCommandId, string[] paramInputParameters)
        {
            System.Collections.Hashtable hashParameters = new System.Collections.Hashtable();
            RenriTia.RFID.RFIDCommandCodeInfo[] cmdCode = this.mGateWay.GetRFIDCommandCodeInfo();

            RenriTia.RFID.RFIDCommandCodeInfo selectedCmdObj = cmdCode[paramSelectedCommandId];
            RenriTia.RFID.RFIDCommandInfo paramRFIDCommandInfo = this.mGateWay.GetRFIDCommandInfo(selectedCmdObj.CmdCode);

            System.Collections.ArrayList paramArrayListParametersExpected = paramRFIDCommandInfo.ParameterInfo;
            try
            {
                // first check for same number of parameters
                if (paramArrayListParametersExpected.Count != paramInputParameters.Length)
                    throw new Exception("Number of Parameters do not match\r\n");                

                RenriTia.RFID.RFIDParamInfo eachRFIDParameterInfo;
                // Inputs pair with expected parameters by position, so the caller must give them
                // in ParameterInfo order.
                for (int i = 0; i <= paramArrayListParametersExpected.Count - 1; i++)
                {
                    eachRFIDParameterInfo = (RenriTia.RFID.RFIDParamInfo)paramArrayListParametersExpected[i];
                    // get each input
                    string input = paramInputParameters[i];
                    try
                    {
                        // Int32 and Byte both parse as Int32 and are checked against MinVal and
                        // MaxVal inclusive; for example, "5" with bounds 0 to 10 is stored as 5,
                        // while "11" raises the range message.
                        if (eachRFIDParameterInfo.ParamType.ToString() == "System.Int32" || eachRFIDParameterInfo.ParamType.ToString() == "System.Byte")
                        {
                            Int32 val = Convert.ToInt32(input);

                            if ((val >= eachRFIDParameterInfo.MinVal) & (val <= eachRFIDParameterInfo.MaxVal))
                            {
                                hashParameters[eachRFIDParameterInfo.OpCode] = val;
                            }
                            else
                            {
                                string valErrMsg = "For " + eachRFIDParameterInfo.ParamName + "\r\nEnter a value between " + eachRFIDParameterInfo.MinVal.ToString() + " and "
                                    + eachRFIDParameterInfo.MaxVal.ToString() + "\r\n";
                                throw new Exception(valErrMsg);
                            }
                        }
                        else if (eachRFIDParameterInfo.ParamType.ToString() == "System.Byte[]")
                        {
                            // For example, "0x1A, 20" splits into "0x1A", where an x after the
                            // first character selects base 16 and gives 26, and "20" in base 10.
                            // "1Ah" has its h removed and is read as hex 1A, also 26.
                            System.Int32 ndx;
                            System.Collections.ArrayList values = new System.Collections.ArrayList();
                            string strBytes;
                            do
                            {
                                // Splits on the first space or comma; the spaces after a separator
                                // go with it, so "1, 2, 3" gives 1, 2 and 3.
                                ndx = input.IndexOfAny(new char[] { ' ', ',' });
                                strBytes = input;
                                // A separator at index 0 does not count as a split, so the loop
                                // ends and the rest of the text is parsed as one token.
                                if (ndx > 0)
                                {
                                    strBytes = input.Substring(0, ndx);
                                    input = input.Substring(ndx + 1).TrimStart(' ');
                                }
                                strBytes = strBytes.Trim();
                                int radix = 10;
                                //determine if input is in hex
                                if (strBytes.IndexOfAny(new char[] { 'x', 'X' }) > 0)
                                    radix = 16;
                                else if (strBytes.IndexOfAny(new char[] { 'h', 'H' }) > 0)
                                {
                                    strBytes = strBytes.Remove(strBytes.IndexOfAny(new char[] { 'h', 'H' }), 1);
                                    radix = 16;
                                }
                                Byte b = Convert.ToByte(strBytes, radix);
                                values.Add(b);
                            } while (ndx > 0);

                            // now do the checks and dthrow exceptions if not match
                            // first check for WriteData
                            if (eachRFIDParameterInfo.ParamName.ToUpper() == "WRITEDATA")  // No. of bytes in param 8 handled separatley by Demo App
                            {
                                // The byte count must already be in the table, so
                                // NUMBER_OF_BYTES_TO_WRITE has to come earlier in ParameterInfo;
                                // otherwise unboxing the missing value throws and this parameter
                                // counts as failed.
                                int numBytes = (int)hashParameters[RenriTia.RFID.RFIDInParamOpCode.NUMBER_OF_BYTES_TO_WRITE];
                                if (values.Count != numBytes)
                                    throw new Exception("Enter " + numBytes + " bytes.\r\n");
                            }

                            // For byte arrays, MinVal and MaxVal bound how many bytes are given,
                            // not their values.
                            if ((values.Count >= eachRFIDParameterInfo.MinVal) & (values.Count <= eachRFIDParameterInfo.MaxVal))
                            {
                                if (values.Count > 0)
                                {
                                    Byte[] valueArray = new Byte[values.Count];
                                    values.CopyTo(valueArray);
                                    hashParameters[eachRFIDParameterInfo.OpCode] = valueArray;
                                }
                            }
                            else
                            {
                                string valErrMsg = "For " + eachRFIDParameterInfo.ParamName + "\r\nEnter minimum " + eachRFIDParameterInfo.MinVal.ToString() + " and maximum " + eachRFIDParameterInfo.MaxVal.ToString() + "\r\n";
                                throw new Exception(valErrMsg);
                            }

                        }
                        else if (eachRFIDParameterInfo.ParamType.ToString() == "System.Boolean")
                        {
                            try
                            {
                                // Tries "true" or "false" first; other text falls back to an
                                // integer, where 0 means false and any other number true, so "1"
                                // gives true.
                                hashParameters[eachRFIDParameterInfo.OpCode] = (System.Convert.ToBoolean(input));
                            }
                            catch
                            {
                                Int32 val = Convert.ToInt32(input);
                                if (val == 0)
                                    hashParameters[eachRFIDParameterInfo.OpCode] = false;
                                else
                                    hashParameters[eachRFIDParameterInfo.OpCode] = true;
                            }
                        }
                        else if (eachRFIDParameterInfo.ParamType.ToString() == "System.String")
                        {
                            hashParameters[eachRFIDParameterInfo.OpCode] = input;
                        }
                    }
                    catch (Exception ex)
                    {
                        // If Param is optional, go to next parameter
                        // otherwise Throw Exception
                        if (!eachRFIDParameterInfo.IsOptional)
                            throw new Exception(ex.Message);
                    }
                }
            }
            catch( Exception ex)
            {
                    // Callers receive a plain Exception with the message of the first failure,
                    // whether a count mismatch, a range error or a parse error; a failed optional
                    // parameter simply leaves no entry.
                    throw new Exception(ex.Message);
            
            }
            return hashParameters;
        }

        /// <summary>
        /// Forwards each non-null event to the lEventHandler subscribers under the shared static
        /// lock; exceptions thrown by subscribers are discarded and do not propagate out of this
        /// handler.
        /// </summary>
        private void HandlerOne(object sender, RenriTia.RFID.RFIDReaderEventArgs args)
        {
            try
            {
                lock (displayLockObject)
                {
                    if (args != null && handler != null)
                    {
                        handler(args);
                    }
                }
            }
            catch
            { }
        }

        public void UnregisterEvents()
        {
            this.UnregisterReaderEvents();
            readerEventStatus = false;
        }

        /// <summary>
        /// Does nothing without a reader. Unregistering first matters because RegisterReaderEvents
        /// overwrites the stored wrapper, and an older wrapper could then no longer be removed.
        /// </summary>
        public void RegisterEvents()
        {
            if (this.mGateWay != null)
            {
                //if already registered, unregister first

                if (readerEventStatus) this.UnregisterEvents();

                //register to receive events from this reader object
                this.RegisterReaderEvents();

                readerEventStatus = true;
            }
        }

        /// <summary>
        /// Uses the same index as getCommands; an index outside the command list throws
        /// IndexOutOfRangeException.
        /// </summary>
        public System.Collections.ArrayList GetCommandParameters(int SelectedCommandID)
        {
            RenriTia.RFID.RFIDCommandCodeInfo[] cmdCode = this.mGateWay.GetRFIDCommandCodeInfo();
            RenriTia.RFID.RFIDCommandCodeInfo selectedCmdObj = cmdCode[SelectedCommandID];
            RenriTia.RFID.RFIDCommandInfo paramRFIDCommandInfo = this.mGateWay.GetRFIDCommandInfo(selectedCmdObj.CmdCode);
            return paramRFIDCommandInfo.ParameterInfo;
        }
        /// <summary>
        /// Lists command descriptions in the reader's own order, so a list position is the index
        /// GetCommandParameters and GetParamInput expect.
        /// </summary>
        public string[] getCommands()
        {
            RenriTia.RFID.RFIDCommandCodeInfo[] cmdCode = this.mGateWay.GetRFIDCommandCodeInfo();
            string[] strCmdCodes = new string[cmdCode.Length];
            int i = 0;
            foreach (RenriTia.RFID.RFIDCommandCodeInfo objRFIDCCInfo in cmdCode)
                strCmdCodes[i++] = objRFIDCCInfo.Description;

            return strCmdCodes;
        }
        #endregion


        #region Delegates and Events
        /// <summary>
        /// Synchronized accessors lock on this instance, so adds and removes do not interleave;
        /// HandlerOne reads the delegate under the separate static lock.
        /// </summary>
        public event LocalEventHandler lEventHandler
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            { 
                handler += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                handler -= value;
            }
        }
        #endregion
	}
}
