using System;
using System.Collections;
using RenriTia.Core.Logger;
using RenriTia.Core.Utils;
using System.Threading;


namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	///	Tag Wrapper structure, which is used as holder for Tag information. 
	/// </summary>
	[Serializable]
	public struct TAGWrapper
	{
		/// <summary>
		///		TAG serial number read.
		/// </summary>
		public string tagSerialNo;
		/// <summary>
		///		TAG Data read in binary format.
		/// </summary>
		public Byte[] tagData;
		/// <summary>
		///		TAG Vendor name, read from the TAG definition xml file.
		/// </summary>
		public string vendorName;
		/// <summary>
		///		TAG Description, read from the TAG definition xml file.
		/// </summary>
		public string description;
		/// <summary>
		///		TAG Name, read from the TAG definition xml file.
		/// </summary>
		public string tagName;
		/// <summary>
		///		Reader Identifier
		/// </summary>
		public string readerId;
		/// <summary>
		///		Reader name
		/// </summary>
		public string readerName;
		/// <summary>
		///		Filter Identifier
		/// </summary>
		public string filterId;
		/// <summary>
		///		Filter Name
		/// </summary>
		public string filterName;
		/// <summary>
		///		TAG Serial number size in read in bytes.
		/// </summary>
		public int tagSNSizeInBytes;
		/// <summary>
		///		TAG Data size read in bytes.
		/// </summary>
		public int tagDataSizeInBytes;
		/// <summary>
		///		TAG data read in Xml format string. Tags data read is converted 
		///		into XML format using the DataParser class object.
		/// </summary>
		public string tagDataXml;
		
		/// <summary>
		///		Printed TAG serial number read.
		/// </summary>
		public string PrintedTagSN;
		/// <summary>
		///		Printed TAG Data.
		/// </summary>
		public string PrintedTagData;
		/// <summary>
		///		EPC TAG URN
		/// </summary>
		public string EPCTagURN;
		/// <summary>
		///		Antenna Identifier
		/// </summary>
		public string antennaId; 
		/// <summary>
		///		Antenna name
		/// </summary>
		public string antennaName;
		/// <summary>
		///		TAG Read count
		/// </summary>
		public int readCount;
		/// <summary>
		///		Time stamp
		/// </summary>
		public string timeStamp;
		/// <summary>
		///		Filter Event Identifier
		/// </summary>
		public string filterEventID; 
		/// <summary>
		///		Filter Event type
		/// </summary>
		public FilterEvent filterEventType;
		/// <summary>
		/// Report set name
		/// </summary>
		public string reportSet;
	}

	/// <summary>
	///     Stores connection ID, overwritten status and read-pointer.
	/// </summary>
	public struct ConnectionInfo
	{
		/// <summary>
		/// ConnectionInfo is a struct held boxed in CIHash, so any change to a copy has to be
		/// stored again under its key.
		/// </summary>
		public string connectionID;    
		public bool isOverWritten;
		public int readIndex;
		public DataLossEventHandler dataLossHandlerDel;
		public ConnectionInfo( string connectionID, bool isOverWritten, int readIndex )
		{
			this.connectionID = connectionID;
			this.isOverWritten = isOverWritten;
			this.readIndex = readIndex;
			this.dataLossHandlerDel = null;
		}
	} //ConnectionInfo

	/// <summary>
	///     EventArgs for DataLossEvent
	/// </summary>
	public class DataLossEventArgs : EventArgs
	{
		public string dataLossEventId;
	    public string connectionID;
	    public TAGWrapper tagOverWritten;
		public DataLossEventArgs( string connectionID, 
				TAGWrapper tagOverWritten, string dataLossEventId )
	    {
	    } //DataLossEventArgs()
	} //class DataLossEventArgs

	/// <summary>
	/// Represents the method that will handle the DataLossEvent event.
	/// </summary>
	public delegate
		void DataLossEventHandler( TagQueue bufObj, 
	                                             DataLossEventArgs e );
	public partial class TagQueue
	{
		/// <summary>
		/// Status of the Queue.
		/// </summary>
		public enum Status : int
		{
			/// <summary>
			/// The numeric values are fixed explicitly, so callers that compare the integer codes
			/// keep working if members are reordered.
			/// </summary>
			Success  = 0,
			Aborted  = 1,	        //Abort called while blocking for new tags
			Timeout  = 2,	        //Blocking read timed out
			OverWrite= 3, 	        //Data being read has been overwritten
			Empty    = 4,	        //No tags in queue
			Error    = 5,
		}
		
		
		#region Private Data
		private string readerID;

	    /// <summary>
	    /// Circular buffer with one writeIndex and a separate readIndex per client connection. size
	    /// counts the filled slots, up to capacity.
	    /// </summary>
	    TAGWrapper[] tagArray;
	    int capacity;
	    int size;
	    int writeIndex;
	    Hashtable CIHash;
	    
	    /// <summary>
	    /// Shared by every queue, so connection numbering and the MAX_CONNECTIONS limit apply
	    /// across all instances.
	    /// </summary>
	    private
	        static int connectionCnt = 0;
	    private
	        static int MAX_CONNECTIONS;

		private bool logTagLastTime = false;
		private uint logTagCounter = 0;
        private
            static readonly ITraceLog log;
	    private readonly object clientLock;
	    private readonly object arrLock;

	    private bool abortGetTags = false;

	    private
            event DataLossEventHandler OnDataLoss;

	    /// <summary>
	    /// Static, so data-loss event IDs stay unique across queues. The per-instance lock below
	    /// guards it.
	    /// </summary>
	    static int dataLossEventIndex = 0;
        object dataLossEventIndexLock;
		#endregion

		static TagQueue()
		{
		}

		public TagQueue(string readerID, int capacity)
		{
		} //constructor
		
		public int Capacity { get { return 0; } }
		
		public int Size { get { return 0; } }

		public void Clear()
		{
		} //Clear()


		public string AddClient() 
		{
			return( null );
		} // AddClient()

		public void RemoveClient(string conID) 
		{
		} // RemoveClient()  

		public void CheckConnection(string conID) 
		{
		} // CheckConnection()
		
		public bool IsClientExist( string conID ) 
		{
			return false;
		} //IsClientExist()

		public Status AddTag(TAGWrapper tag) 
		{
			return( Status.Success );
		} //AddTag()

		/// <summary>
		///			Reads from the TagQueue. Blocks till both the following conditions are true
		///			1. An element is available(readIndex<writeIndex)
		///			2. Data has not been overwritten to the extent that local read-pointer points
		///			to a non-existent index
		///			<P>In this case, the queue returns the tags read so far and a boolean
		///			flagging if data has been overwritten</P>
		/// </summary>
		/// <param name="conID">
		///		Connection ID for client present or not.
		///	</param>
		/// <param name="noOfTags">
		///		Number of tags to be read.
		///	</param>
		/// <param name="status">
		///		TagQueue status.
		///	</param>
		/// <returns>
		///		TAG Wrapper structure with tag and state information.
		///	</returns>
		public TAGWrapper[] GetTags( string conID, int noOfTags, out Status status ) 
		{
			ConnectionInfo CI;
			// A missing connection throws here, while the timeout overload below returns an empty
			// array with Status.Empty instead.
			if( CIHash[conID] == null )
			{
				status = Status.Error;
				throw new NoTagDataException( "No connection with ConnID: " + conID );
			}
			else
				CI = (ConnectionInfo) CIHash[conID];
            
			// The array always has noOfTags slots. When the loop stops early, the slots after the
			// last tag read stay default values.
			TAGWrapper[] tags = new TAGWrapper[ noOfTags ];


			// Cleared on entry, so an Abort issued before this call does not cut this read short.
			abortGetTags = false;
			status = Status.Success;
			for( int i = 0; i < noOfTags; i++ )
			{
				// Reads at CI's read index, which increaseReadIndex moves on and stores.
				TAGWrapper tag = GetTag(out status, CI.readIndex, System.Threading.Timeout.Infinite );
				//if error encountered, return null for error in decode process
				if(  status == Status.Error )
				{
					return null;	
				}
				else
				{
					tags[i] = tag;
					if( status == Status.OverWrite )
					{
						// The flag goes into the copy, and the copy is written back so other
						// readers of CIHash see the overwrite.
						CI.isOverWritten = true;
						CIHash[conID] = CI;
						break; // break out
					} //if
					
					//increase read index, only past a tag that was read
					if( !abortGetTags && status == Status.Success )
						increaseReadIndex(conID, ref CI);
				} //else
			}//for
			return( tags );
		} //GetTags()

		/// <summary>
		/// Reads from the TagQueue (same rules that apply without the timeout value apply here). 
		///     Blocks for a timeout period, if unable to read
		/// </summary>
		/// <param name="conID">
		///		Connection ID for client present or not.
		///	</param>
		/// <param name="noOfTags">
		///		Number of tags to be read.
		///	</param>
		/// <param name="status">
		///		TagQueue status.
		///	</param>
		/// <param name="timeout">
		///		TimeOut for reading the tags.
		///	</param>
		///	<returns>
		///		TAG Wrapper structure with tag and state information.
		///	</returns>
		public TAGWrapper[] GetTags(string conID, int noOfTags, out Status status, int timeout) 
		{

			ConnectionInfo CI;
			if(CIHash[conID] == null)
			{
				status = Status.Empty;
				
				return new TAGWrapper[0];
			}
			else
			{
				CI = (ConnectionInfo) CIHash[conID];
			}
           
			// A timeout or error slot is left default but the loop goes on, so callers should
			// count filled entries and not rely on the array length.
			TAGWrapper[] tags = new TAGWrapper[noOfTags];
			
			abortGetTags = false;
			status = Status.Success;
			int tagCount = 0;
			for(int i = 0; i < noOfTags; i++)
			{
				// Checked before each read, so an Abort between tags returns the tags gathered so
				// far with Status.Aborted.
				if (abortGetTags)
				{
					status = Status.Aborted;
					break;
				} //if
                TAGWrapper tag = GetTag(out status, CI.readIndex, timeout);
				if ((status != Status.Error) && (status != Status.Timeout))
				{
					tags[i] = tag;
					tagCount++;
				} //if
				

				if(status == Status.OverWrite)
				{
					CI.isOverWritten = true;
					CIHash[conID] = CI;
					break;
				}//if
				
				//increase read index, only past a tag that was read
				if(!abortGetTags && status == Status.Success)
				{
					increaseReadIndex(conID, ref CI);
				} //if
			}//for
			return( tags );
		} //GetTags()

		//gets tag
		private
			TAGWrapper GetTag(out Status status, int readIndex, int timeout) 
		{
			TAGWrapper tag = new TAGWrapper();
			// Every index and size test runs under arrLock, and the same lock is the monitor that
			// Monitor.Wait releases while blocking.
			lock( arrLock ) 
			{
				// Equal indices with the buffer not full means this reader has caught up, so the
				// call returns Empty at once without blocking.
				if( readIndex == writeIndex && capacity != size ) 
				{
					status = Status.Empty;
					return( tag );
				}
				// Blocks only when the queue holds no tags at all. Timeout.Infinite waits until a
				// Pulse on arrLock.
				if( readIndex == writeIndex && size == 0 ) 
				{
					try
					{
						Monitor.Wait( arrLock, timeout );
					} // try
					catch( ThreadInterruptedException thrIntEx )
					{
						log.Debug( "GetTag() : " + thrIntEx );
						throw( thrIntEx );   
					}

					// The flag is reset here, so one Abort wakes and ends a single waiting read.
					if( abortGetTags )
					{
						status = Status.Aborted;
						abortGetTags = false;
						return( tag );
					} //if
					// size is still 0 after the wait, so it ended by timing out and not by a new
					// tag.
					if( size == 0) 
					{
						status = Status.Timeout;
						return( tag );
					} //if
				} 
				else if( readIndex == writeIndex && size == capacity ) 
				{
					status = Status.OverWrite;
					return( tag );
				}
    
				// After a successful wait the code falls through to here, reading the slot at
				// readIndex under the same lock.
				tag = tagArray[readIndex];
				status = Status.Success;
			} // lock
			return( tag );
		} //GetTag()

		public void Abort() 
		{
		} //Abort()

		public void AbortAndClear() 
		{
		} // AbortAndClear()


		public void RegisterEvent(string conID, DataLossEventHandler del) 
		{
		} // RegisterEvent()

		public void UnRegisterEvent( string conID, DataLossEventHandler del )
		{
		} //UnRegisterEvent()

		private string CreateDataLossEventId() 
		{
			return null;
		}
    } //TagQueue

	/// <summary>
	/// The listeners here use 011's TagQueue (RenriTia.Application.ListnerApplication), which
	/// keeps a read index per client; this queue is kept as declared and is not used.
	/// </summary>
	public partial class TagQueue
	{
		private void increaseReadIndex(string conID, ref ConnectionInfo CI)
		{
			CI.readIndex = (CI.readIndex + 1) % capacity;
			CIHash[conID] = CI;
		}
	}
} //namespace RenriTia.RFID.RFIDAppFactory
