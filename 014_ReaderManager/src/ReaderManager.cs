/*
 * Wraps one RFID reader obtained from a factory, plus a small helper that stacks text boxes in a
 * form. ConnectReader turns a configuration string into a UTF-8 stream for the factory and stores
 * the reader and its identity fields. RegisterEvents attaches one wrapped handler to four reader
 * event kinds and passes each event on to lEventHandler subscribers; UnregisterEvents and
 * DisconnectReader detach it. Commands are addressed by their position in the reader's command
 * code array: getCommands and GetCommandParameters describe them, and ExecuteReaderCommand
 * converts string inputs through GetParamInput and runs the command on another thread. The command
 * methods use mReader without a null check, so a reader must be connected first.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Text;
using System.Security.Cryptography;
using System.Windows.Forms;
using RenriTia.RFID;

namespace ReaderManager
{
    /// <summary>
    /// Holds one reader with its descriptive fields; most fields are plain values set through the
    /// properties or by ConnectReader.
    /// </summary>
    public class ReaderNode
    {	
        //local copies of parameters
        private string config = "";
        /// <summary>
        /// A null mReader means no reader is connected; ToString and the event methods check for
        /// it, but the command methods do not.
        /// </summary>
        private RenriTia.RFID.IRFIDReader mReader = null;
        /// <summary>
        /// Reached only through the Parent property, and never set to match the GatewayID string.
        /// </summary>
        private RenriTia.RFID.IRFIDReader mGateway = null;
        private string sReaderID = "";
        private string sReaderName = "";
        private string sGatewayID = "";
        private string sDesc = "";
        private int Node = 0;
        private string sVendor = "";
        private string sModel = "";
        /// <summary>
        /// These three strings start as null, while the other string fields start empty.
        /// </summary>
        private string sABXProtocol;
        private string sTagType = "";
        private string sCOM = "";
        private string sHostIP;
        private string sHostPort;
        //Event Handler Stuff
        private bool readerEventStatus = false;	//flag for registered reader events
     
        //reader event handler
        private RenriTia.RFID.RFIDReaderEventHandler readerEventHandler = null;
        /// <summary>
        /// Subscribers receive only the event arguments; the sender from the reader is dropped in
        /// HandlerOne.
        /// </summary>
        public delegate void LocalEventHandler(RenriTia.RFID.RFIDReaderEventArgs args);
        public event LocalEventHandler lEventHandler;
        //async method invoker
        private System.IAsyncResult ar = null;
        /// <summary>
        /// Matches the signature of mReader.Execute, so the call can be started with BeginInvoke
        /// and finished with EndInvoke.
        /// </summary>
        public delegate void RFIDReaderExecuteDelegate(RenriTia.RFID.RFIDCommandOpCode iCmdCode, Hashtable objInHashtable, out Hashtable objOutHashtable);
        //display lock object
        private static object displayLockObject = new object();

        //Constructors
        public ReaderNode() {}

        /// <summary>
        /// This constructor neither registers events nor sets ReaderName, so ToString starts with
        /// an empty name before the "(" part.
        /// </summary>
        public ReaderNode(RenriTia.RFID.IRFIDReader Reader, string ReaderID, string ConfigXml, string GatewayID)
        {
            config = ConfigXml;
            mReader = Reader;
            sReaderID = ReaderID;
            sGatewayID = GatewayID;
        }
        //Properties
        public string ConfigXml
        {
            get
            {
                return config;
            }
            set
            {
                config = value;
            }
        }

        public RenriTia.RFID.IRFIDReader Reader
        {
            get
            {
                return mReader;
            }
            set
            {
                mReader = value;
            }
        }
        public RenriTia.RFID.IRFIDReader Parent
        {
            get
            {
                return mGateway;
            }
            set
            {
                mGateway = value;
            }
        }
        public string ReaderID
        {
            get
            {
                return sReaderID;
            }
            set
            {
                sReaderID = value;
            }
        }
        public string ReaderName
        {
            get
            {
                return sReaderName;
            }
            set
            {
                sReaderName = value;
            }
        }
        public int NodeNumber
        {
            get
            {
                return Node;
            }
            set
            {
                Node = value;
            }
        }
        public string GatewayID
        {
            get
            {
                return sGatewayID;
            }
            set
            {
                sGatewayID = value;
            }
        }
        public string Model
        {
            get
            {
                return sModel;
            }
            set
            {
                sModel = value;
            }
        }
        public string Vendor
        {
            get
            {
                return sVendor;
            }
            set
            {
                sVendor = value;
            }
        }
        public string ABXProtocol
        {
            get
            {
                return sABXProtocol;
            }
            set
            {
                sABXProtocol = value;
            }
        }
        public string TagType
        {
            get
            {
                return sTagType;
            }
            set
            {
                sTagType = value;
            }
        }
        public string COMPort
        {
            get
            {
                return sCOM;
            }
            set
            {
                sCOM = value;
            }
        }
        public string Description
        {
            get
            {
                return sDesc;
            }
            set
            {
                sDesc = value;
            }
        }
        public string HostIP
        {
            get
            {
                return sHostIP;
            }
            set
            {
                sHostIP = value;
            }
        }
        public string HostPort
        {
            get
            {
                return sHostPort;
            }
            set
            {
                sHostPort = value;
            }
        }

        //Methods

        public override string ToString()
        {	
            // With name "X100 - R1", ID "R1", gateway "G1" and node 3 this gives "X100 - R1(R1)
            // connected to G1 (Node: 3).".
            if(mReader != null)
                return sReaderName + "(" + sReaderID + ") connected to " +
                    sGatewayID + " (Node: " + Node + ").";
            else
                return "No reader connected!";
        }
		
		//store into byte array, so that Config.cs doesn't have to know about the RFID API
        public bool ConnectReader( RenriTia.RFID.IRFIDReaderFactory readerFactory, string ReaderID, string Vendor, 
            string Model, string fs, string GatewayID)
        {
            // Create an encoding object to ensure the encoding standard for the source text is Unicode.
            UTF8Encoding byte_array = new UTF8Encoding();
            // The factory reads the configuration from this stream, which is disposed once the
            // using block ends, after the factory call has returned.
            using(MemoryStream memoryStream = new MemoryStream(byte_array.GetBytes(fs)))
            {
                   try
                   {
                        // A null reader counts as a failure; on failure none of the fields below
                        // are changed. Events are not registered here, so RegisterEvents must be
                        // called separately.
                        IRFIDReader reader = readerFactory.GetOrCreateReader(ReaderID, Vendor, Model, memoryStream);
                        if( reader != null)
                        {
                          this.mReader = reader;
                          this.sModel = Model;
                          this.sVendor = Vendor;
                          this.config = fs;
                          this.sReaderID = ReaderID;
                          this.sGatewayID = GatewayID;
                          // For example, Model "X100" and ID "R1" give "X100 - R1".
                          this.sReaderName = sModel + " - " + sReaderID;
                          return true;
                        }
                            else
                                {
                                    throw new FailedToConnectExcepton("Failed to connect node");
                                }
                    }
                   catch(Exception error)
                   {
                       // Both the null-reader case and any factory error reach callers as a plain
                       // Exception that carries only the message, not the original exception type.
                       throw new Exception(error.Message);
                   }
               }
        }

		//disconnects (deletes) reader using factory
        public bool DisconnectReader( RenriTia.RFID.IRFIDReaderFactory readerFactory, string ReaderID )
        {
            // The events come off and mReader is cleared, so ToString no longer reports the
            // reader as connected.
            UnregisterReaderEvents();
            // Events are removed first because UnregisterReaderEvents needs mReader; clearing it
            // first would make that call return false and leave the handler attached.
            mReader = null;
            // The result is always true; the only way to report a failure is an exception from the
            // factory.
            readerFactory.DeleteReader(ReaderID);
            return true;
        }

		//unregisters events
        private bool UnregisterReaderEvents()
        {
            // With no reader there is nothing to detach, and false is returned.
            if(mReader != null){
                //Unregister this reader instance's Event Handlers

                mReader.RemoveReaderEventSentHandler(readerEventHandler);
                // The same wrapper instance was added to all four event kinds, so that one
                // reference is removed from each.
                mReader.RemoveReaderEventReceivedHandler(readerEventHandler);
                mReader.RemoveReaderEventReceivedNextHandler(readerEventHandler);
                mReader.RemoveReaderEventExceptionHandler(readerEventHandler);
                // Cleared so that the next registration builds a new wrapper.
                readerEventHandler = null;
                return true;
            }
            return false;
        }

		//registers events
        private bool RegisterReaderEvents()
        {
            if(mReader != null){
                // A single wrapped delegate is kept in a field so that UnregisterReaderEvents can
                // remove exactly the instance that was added.
                readerEventHandler = EventWrapper.Create(new RenriTia.RFID.RFIDReaderEventHandler(HandlerOne));

                //Register this reader instance's Event Handlers
                mReader.AddReaderEventSentHandler(readerEventHandler);
                mReader.AddReaderEventReceivedHandler(readerEventHandler);
                mReader.AddReaderEventReceivedNextHandler(readerEventHandler);
                mReader.AddReaderEventExceptionHandler(readerEventHandler);
                return true;
            }
            return false;
        }

        //get the command parameters
        private Hashtable GetParamInput(int paramSelectedCommandId, string[] paramInputParameters)
        {		
			// Builds a map from each parameter's opcode to a typed value, converting the input
			// strings in the order of the command's ParameterInfo list.
			Hashtable mapParameters = new Hashtable();            
            RFIDCommandCodeInfo[] mapRfidCommandCodeInfo = mReader.GetRFIDCommandCodeInfo();
            // The id is a position in the command code array, not a command code; an out-of-range
            // id throws here, before the try block.
            RFIDCommandCodeInfo rfidCommandCodeInfoObj = mapRfidCommandCodeInfo[paramSelectedCommandId];
            RFIDCommandInfo rfidCommandInfoObj = mReader.GetRFIDCommandInfo(rfidCommandCodeInfoObj.CmdCode);            
            ArrayList arLstParameterInfo = rfidCommandInfoObj.ParameterInfo;
            
			try
            {
                // There must be one input string for every parameter, optional ones included.
                if (arLstParameterInfo.Count != paramInputParameters.Length)
                    throw ( new Exception("Number of Parameters do not match" + "\r\n"));

                for (int i = 0; i <= arLstParameterInfo.Count - 1; i++)
                {
                    RFIDParamInfo paramInfo = (RFIDParamInfo)arLstParameterInfo[i];
                    //Get param input
                    string cmdParamInput = paramInputParameters[i];
                    
                    try
                    {
                        // The type is matched on its full name text, such as "System.Int32"; Byte
                        // parameters are also parsed and range-checked as int and stored as int.
                        if (paramInfo.ParamType.ToString() == typeof(Int32).FullName
                            || paramInfo.ParamType.ToString() == typeof(Byte).FullName)
                        {
                            //int type conversion
                            int intType = System.Convert.ToInt32(cmdParamInput);
                            // For example, with MinVal 0 and MaxVal 255 the input "300" throws an
                            // exception whose message names the allowed range.
                            if (intType >= paramInfo.MinVal && intType <= paramInfo.MaxVal)
                                mapParameters[paramInfo.OpCode] = intType;
                            else
                                throw new Exception("For " + paramInfo.ParamName + "\r\nEnter a value between " + paramInfo.MinVal.ToString() + " and " + paramInfo.MaxVal.ToString() + "\r\n");
                        }
                        else if (paramInfo.ParamType.ToString() == typeof(Byte[]).FullName)
                        {
                            //byte[] type conversion
                            int index = 0;
                            ArrayList paramVal = new ArrayList();

                            // Trace for "0x1A, 2": the comma sits at index 4, so the first piece
                            // is "0x1A" and the rest becomes "2"; "0x1A" holds an x, so it is read
                            // in base 16 as 26. The next pass finds no separator, reads 2 and ends
                            // the loop, giving bytes 26 and 2.
                            do
                            {
                                // Values are separated by a space or comma; the spaces after a
                                // separator go with it, so "1, 2" gives 1 and 2. Two separators
                                // in a row leave a piece that Convert.ToByte rejects.
                                index = cmdParamInput.IndexOfAny(new char[] { ' ', ',' });
                                string substr = cmdParamInput;
                                // A separator at index 0 is treated like no separator: the whole
                                // trimmed input is parsed as one piece and the loop ends.
                                if (index > 0)
                                {
                                    substr = cmdParamInput.Substring(0, index);
                                    cmdParamInput = cmdParamInput.Substring(index + 1).TrimStart(' ');
                                }
                                substr = substr.Trim();
                                int hexOrInt = 10;

                                //taking care of hex inputs
                                if (substr.IndexOfAny(new char[] { 'x', 'X' }) > 0)
                                    hexOrInt = 16;
                                else if (substr.IndexOfAny(new char[] { 'h', 'H' }) > 0)
                                {
                                    // The h suffix form is dropped before parsing, so "1Ah"
                                    // becomes "1A" and is read as 26; the x form stays because
                                    // Convert.ToByte accepts a 0x prefix in base 16. Both checks
                                    // need the letter after position 0.
                                    substr = substr.Remove(substr.IndexOfAny(new char[] { 'h', 'H' }), 1);
                                    hexOrInt = 16;
                                }

                                Byte byteType = System.Convert.ToByte(substr, hexOrInt);
                                paramVal.Add(byteType);
                            }
                            while (index > 0);

                            //Special case for WriteData
                            if (paramInfo.ParamName.ToUpper() == "WRITEDATA")
                            {
                                // Relies on the byte-count parameter coming earlier in the list
                                // and already being stored as an int; if it is missing, the cast
                                // throws and is handled by the catch below like any other
                                // conversion error.
                                int noBytesToWrite = (Int32)mapParameters[RFIDInParamOpCode.ORGEN_IN_PARAM_NBYTESTOWRITE];
                                if (paramVal.Count != noBytesToWrite)
                                    throw new Exception("Enter " + noBytesToWrite.ToString() + " bytes." + "\r\n");
                            }

                            //Min and Max
                            if (paramVal.Count < paramInfo.MinVal || paramVal.Count > paramInfo.MaxVal)
                                throw new Exception("For " + paramInfo.ParamName + "\r\nEnter minimum " + paramInfo.MinVal.ToString() + " and maximum " + paramInfo.MaxVal.ToString() + "\r\n");

                            if (paramVal.Count > 0)
                            {
                                Byte[] bytes = new Byte[paramVal.Count];
                                paramVal.CopyTo(bytes);
                                mapParameters[paramInfo.OpCode] = bytes;
                            }
                        }
                        else if (paramInfo.ParamType.ToString() == typeof(bool).FullName)
                        {
                            try
                            {
                                // "true" and "false" are tried first; otherwise the input is read
                                // as an integer, where 0 is false and any other number is true, so
                                // "2" gives true. Input that is neither throws from the inner
                                // catch.
                                mapParameters[paramInfo.OpCode] = System.Convert.ToBoolean(cmdParamInput);
                            }
                            catch
                            {
                                int boolType = System.Convert.ToInt32(cmdParamInput);
                                if (boolType == 0)
                                    mapParameters[paramInfo.OpCode] = false;
                                else
                                    mapParameters[paramInfo.OpCode] = true;
                            }
                        }
                        else if (paramInfo.ParamType.ToString() == typeof(String).FullName)
                        {
                            //string type conversion
                            mapParameters[paramInfo.OpCode] = cmdParamInput;
                        }
                    }
                    catch (Exception err)
                    {
                        // For optional parameters, conversion and range errors are dropped and the
                        // opcode is left out of the map; for required ones only the message is
                        // rethrown. Types that match no branch add nothing to the map.
                        if (!paramInfo.IsOptional)
                            throw new Exception(err.Message);
                    }
                }				
			}
			catch(Exception error)
			{
				// Callers get a plain Exception with the message of the first failing parameter.
				throw new Exception(error.Message);
			}//end try-catch for getting parameters

			// For example, a single Int32 parameter given "5" yields a map with one entry, that
			// parameter's opcode mapped to 5.
			return mapParameters;
		}

        //handles reader events
        private void HandlerOne(Object sender, RFIDReaderEventArgs args)
        {
            // The lock object is static, so events from all ReaderNode instances reach subscribers
            // one at a time.
            lock (displayLockObject)
            {
                try
                {
                    if (args != null && lEventHandler != null)
                    {
                        // Exceptions thrown by subscribers are discarded here, so they never
                        // propagate back into the reader's event raising.
                        this.lEventHandler(args);
                    }
                }
                catch{}
            }
        }

        //unregisters events with reader (external acces method)
        public void UnregisterEvents()
        {
            UnregisterReaderEvents();
            // Cleared so that a later RegisterEvents does not unregister a second time.
            this.readerEventStatus = false;
        }

		//registers events with reader (external acces method)
        public void RegisterEvents()
        {            
            // With no reader, nothing happens and the flag keeps its value.
            if (mReader != null)
            {
				//make sure no registered handlers exist before creating new ones
                if(readerEventStatus)
                    UnregisterEvents();

                // Each registration creates a new wrapper, so without the earlier unregister the
                // old one would stay attached and every event would be delivered twice.
                RegisterReaderEvents();
                readerEventStatus = true;
            }
        }

		//executes the command at that index of the reader's command list without waiting for it;
		//the sent command and the response arrive as reader events
        public void ExecuteReaderCommand(int commandIndex, string[] parameters)
        {
            // Parameter errors from GetParamInput are thrown here, on the calling thread, before
            // the command is started.
            RFIDCommandCodeInfo rfidCommandCodeInfoObj = mReader.GetRFIDCommandCodeInfo()[commandIndex];
            Hashtable inParams = GetParamInput(commandIndex, parameters);
            Hashtable outParams;
            RFIDReaderExecuteDelegate execute = new RFIDReaderExecuteDelegate(mReader.Execute);
            // The delegate is passed as the async state so ExecuteCompleted can call EndInvoke on
            // it; ar holds only the most recent call.
            ar = execute.BeginInvoke(rfidCommandCodeInfoObj.CmdCode, inParams, out outParams, new AsyncCallback(ExecuteCompleted), execute);
        }

		//ends the asynchronous execute; a failure has already been reported as a reader event
        private void ExecuteCompleted(IAsyncResult result)
        {
            Hashtable outParams;
            // EndInvoke rethrows any exception from Execute, and it is discarded here; the output
            // map is not used.
            try
            {
                ((RFIDReaderExecuteDelegate)result.AsyncState).EndInvoke(out outParams, result);
            }
            catch{}
        }

		//gets the list of parameters of a command the reader can perform
        public ArrayList GetCommandParameters(int SelectedCommandID)
        {
            // Uses the same index lookup as GetParamInput, so the list order is the order of the
            // strings ExecuteReaderCommand expects.
            RFIDCommandCodeInfo[] mapRfidCommandCodeInfo = mReader.GetRFIDCommandCodeInfo();
            RFIDCommandCodeInfo rfidCommandCodeInfoObj = mapRfidCommandCodeInfo[SelectedCommandID];
            RFIDCommandInfo rfidCommandInfoObj = mReader.GetRFIDCommandInfo(rfidCommandCodeInfoObj.CmdCode);
            return rfidCommandInfoObj.ParameterInfo;
        }//end get command parameters
        
		//gets a string of the description of commands a reader can perform
        public string[] getCommands()
        {
            // The descriptions keep the array order, so position i is the index to pass to
            // GetCommandParameters and ExecuteReaderCommand.
            RFIDCommandCodeInfo[] rfidCommandCodeInfoArray = mReader.GetRFIDCommandCodeInfo();
            string[] commandDescriptionArray = new string[rfidCommandCodeInfoArray.Length];
            
			//store the descriptions for each command inside of string array
            int i = 0;
            foreach (RenriTia.RFID.RFIDCommandCodeInfo cmdInfo in rfidCommandCodeInfoArray)
                commandDescriptionArray[i++] = cmdInfo.Description;
            
            return commandDescriptionArray;
        }//end get commands
    }//end readernode class
}//end namespace

//a simpler version of specialized text box array that can be used in any form setting.
public class TextBoxArray : CollectionBase
{
    /// <summary>
    /// The form is always set; the constructors set at most one of the panel and the group box.
    /// </summary>
    System.Windows.Forms.Form HostForm;
    System.Windows.Forms.Panel HostPanel;
    System.Windows.Forms.GroupBox HostGroupBox;

    public TextBoxArray(System.Windows.Forms.Form host)
    {
        this.HostForm = host;
    }

    public TextBoxArray(Form paramForm, Panel paramPanel)
    {
        this.HostForm = paramForm;
        this.HostPanel = paramPanel;
    }

    public TextBoxArray(Form paramForm, GroupBox paramGroupBox)
    {
        this.HostForm = paramForm;
        this.HostGroupBox = paramGroupBox;
    }

    //Add new text box to (new) location (top + 25 from last)
    public System.Windows.Forms.TextBox AddNewTextBox()
    {
        TextBox tb = new TextBox();
        // The box is added to the list first, so Count already includes it: the first box sits at
        // Top 25, the second at 50.
        base.List.Add(tb);

        //Controls in a form are made part of form using Controls.Add()
        HostForm.Controls.Add(tb);

        // The box is first added to the form's controls; setting Parent then moves it into the
        // panel or group box.
        if (HostPanel != null)
            tb.Parent = HostPanel;

        if (HostGroupBox != null)
            tb.Parent = HostGroupBox;

        //Specify the position of the TextBox
        tb.Top = base.Count * 25;
        // Every box shares this fixed left edge and width, so the boxes form a single column.
        tb.Left = 130;
        tb.Width = 100;
        tb.Text = "";
        return tb;
    }

    /// <summary>
    /// Read-only; it casts the stored item back to a TextBox.
    /// </summary>
    public System.Windows.Forms.TextBox this[int Index]
    {
        get
        {
            return (System.Windows.Forms.TextBox)base.List[Index];
        }
    }
    public void Remove()
    {
        // Removes the newest box from the same container that AddNewTextBox used, checking panel,
        // then group box, then form; the box is detached but not disposed. An empty list does
        // nothing.
        if (base.Count > 0)
        {
            if (this.HostPanel != null)
                this.HostPanel.Controls.Remove(this[base.Count - 1]);
            else if (this.HostGroupBox != null)
                this.HostGroupBox.Controls.Remove(this[base.Count - 1]);
            else
                this.HostForm.Controls.Remove(this[base.Count - 1]);

            base.List.RemoveAt(base.Count - 1);
        }
    }
    public void RemoveAll()
    {
        // The count is taken first because each Remove lowers base.Count; a loop bound to
        // base.Count would stop halfway.
        int cnt = base.Count;
        for (int i = 0; i <= cnt - 1; i++)
            Remove();
    }
}
