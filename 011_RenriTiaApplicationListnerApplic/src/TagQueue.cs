using System;
using System.Collections;
using System.Threading;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Lifetime;
using System.Reflection;
using RenriTia.Core.Logger;
namespace RenriTia.Application.ListnerApplication
{
	/// <summary>
	/// Summary description for TagQueue.
	/// </summary>
	public class TagQueue
	{
		private static readonly ITraceLog log = TraceLogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
		
		public enum Status : int
		{
			Success = 0,
			Aborted = 1, 
			Timeout = 2,
			OverWrite = 3,
			Empty = 4,
			Error = 5
		}
		
		private static int connectionCnt = 0;
		private static int MAX_CONNECTIONS = 5000;

		private string readerID;
		private int capacity = 100;
		private TAGWrapper[] tagArray;
		private int writeIndex = 0;
		private int size;
		private Hashtable CIHash = new Hashtable();
		private bool logTagLastTime = false;
		private uint logTagCounter = 0;

		private readonly object arrLock = new object();
		private bool abortGetTags = false;
				
		private event DataLossEventHandler OnDataLoss;
		
		private static int dataLossEventIndex = 1;
		private object dataLossEventIndexLock = new object();

		public TagQueue(string readerID, int capacity)
		{
			this.readerID = readerID;
			if (capacity > 0)
				this.capacity = capacity;

			tagArray = new TAGWrapper[this.capacity];

			Clear();

			if (log.IsDebugEnabled)
			{
				log.Debug(string.Format("Buffer created size = {0}",this.capacity));
			}
		}
		
		public int Capacity
		{
			get {return capacity;}
		}

		public int Size 
		{
			get {return size;}
		}

		public void Clear()
		{
			writeIndex = 0;
			size = 0;
			abortGetTags = false;			
			Array.Clear(tagArray,0,tagArray.Length);			
		}		

		//Client related Functions
		public string AddClient()
		{
			lock(arrLock)
			{
				if(connectionCnt > MAX_CONNECTIONS)
				{
					connectionCnt = 1;				
				}
				int curClientNo = connectionCnt++;

				string connectionID = "CONNECT" + curClientNo.ToString("D5") + connectionCnt;				
 
				int readIndex = writeIndex;

				if (readIndex == capacity)
					readIndex = 0;

				CIHash.Add(connectionID,new ConnectionInfo(connectionID,false,readIndex));
				return connectionID;
			}				
		}

		public void RemoveClient(string conID)
		{
			lock(arrLock)
			{
				CheckConnection(conID);			
				CIHash.Remove(conID);
				
			}
			
		}

		public void CheckConnection(string conID)
		{		
			if (!CIHash.ContainsKey(conID))
				throw new ApplicationException("Client not Added");

			if (CIHash[conID] == null)
				throw new ApplicationException("Client not Added");

		}

		public bool IsClientExist(string conID)
		{
			return CIHash.ContainsKey(conID);
		}
		//Client related Functions End

		//Data Loss functions
		public Status AddTag(TAGWrapper tag)
		{
			abortGetTags = false;
			Status overWriteFlag = Status.Success;
			lock(arrLock)
			{
				// Data is overwritten only where a client's unread tags fill the buffer.
				bool overflow = false;
				foreach (ConnectionInfo ci in CIHash.Values)
					overflow = overflow || ci.isOverWritten;
				if (overflow)
				{
					if (logTagLastTime)
						logTagCounter++;
					else
						log.Warn("TagQueue::AddTag ::overflow, Data is overwritten.  " + tag.filterId);

					if (writeIndex == capacity)
						writeIndex = 0;

					overWriteFlag = Status.OverWrite;

					if(logTagCounter > 0)
						log.Warn("TagQueue::AddTag ::overflow, Data is overwritten. TIMES = " + logTagCounter + "  " + tag.filterId);
					
					logTagLastTime = true;
					logTagCounter = 0;
				}

				if (overWriteFlag != Status.OverWrite)
					logTagLastTime = false;

				foreach(object conID in new ArrayList(CIHash.Keys))
				{
					ConnectionInfo clientConnectionInfo = (ConnectionInfo)CIHash[conID];
					if (clientConnectionInfo.isOverWritten)
					{
						TAGWrapper overWrittenTag = tagArray[writeIndex];
						string dataLossEventID = CreateDataLossEventId(); 
						DataLossEventArgs e = new DataLossEventArgs(clientConnectionInfo.connectionID,overWrittenTag,dataLossEventID);
					
						if (OnDataLoss != null)
							OnDataLoss(this,e);
						clientConnectionInfo.readIndex = (writeIndex + 1) % capacity;
					}
					else if ((writeIndex + 1) % capacity == clientConnectionInfo.readIndex)
						clientConnectionInfo.isOverWritten = true;
					CIHash[conID] = clientConnectionInfo;
				}
				tagArray[writeIndex++] = tag;
				if (writeIndex == capacity)
					writeIndex = 0;
				
				size++;
				if (size > capacity)
					size = capacity;

				if (size > 0)
					Monitor.PulseAll(arrLock);
			}
			return overWriteFlag;			
		}			

		public TAGWrapper[] GetTags(string conID, int noOfTags, out Status status)
		{
			return GetTags(conID, noOfTags, out status, -1);			
		}		

		public TAGWrapper[] GetTags(string conID, int noOfTags, out Status status, int timeout)
		{
			abortGetTags = false;
			status = Status.Success;
			TAGWrapper[] temp;

			lock(arrLock)
			{
				CheckConnection(conID);

				ConnectionInfo cInfo = (ConnectionInfo)CIHash[conID];

				if (noOfTags > capacity) 
					noOfTags = capacity;			
				
				ArrayList retTags = new ArrayList();	

				for (int i = 0; i < noOfTags; i++)
				{
					TAGWrapper t = (i == 0 && cInfo.isOverWritten) ? tagArray[cInfo.readIndex] : GetTag(out status, cInfo.readIndex, timeout);
					if (status != Status.Success) 
					{
						break;
					}					
					retTags.Add(t);
				
					cInfo.readIndex++;
					if (cInfo.readIndex == capacity) cInfo.readIndex = 0;
				}			

				temp = (TAGWrapper[])retTags.ToArray(typeof(TAGWrapper));

				cInfo.isOverWritten = false;

				CIHash[conID] = cInfo;
								
				return temp;
				
			}
		}		

		private TAGWrapper GetTag(out Status status, int readIndex, int timeout)
		{
			abortGetTags = false;
			status = Status.Success;
			TAGWrapper ret = new TAGWrapper();
			
			lock(arrLock)
			{
				if (writeIndex != readIndex)
					return tagArray[readIndex];
				else
				{
					if (!Monitor.Wait(arrLock, timeout))
					{
						status = Status.Timeout;
						return ret;
					}
					else
					{
						if (abortGetTags)
						{
							status = Status.Aborted; 
							return ret;
						}
						else
						{ 
							return tagArray[readIndex];
						}
					}
				}
			}
		}

		public void Abort()
		{
			lock (arrLock)
			{
				abortGetTags = true;
				Monitor.PulseAll(arrLock);
				Console.WriteLine("st = Aborted");
			}
		}
		
		public void AbortAndClear()
		{ 
			lock (arrLock)
			{
				Clear();
				Monitor.PulseAll(arrLock);
				abortGetTags = true;
			}
		}

		public void RegisterEvent(string conID, DataLossEventHandler del)
		{		
			CheckConnection(conID);
			ConnectionInfo _cInfo = (ConnectionInfo)CIHash[conID]; 
			if (del!= null)
				_cInfo.dataLossHandlerDel = del;
			OnDataLoss += del;
		}

		public void UnRegisterEvent(string conID, DataLossEventHandler del)
		{
			CheckConnection(conID);
			ConnectionInfo _cInfo = (ConnectionInfo)CIHash[conID]; 
			_cInfo.dataLossHandlerDel = null; 
			OnDataLoss -= del;
		}

		private string CreateDataLossEventId()
		{
			int index = 0;
			lock(dataLossEventIndexLock)
			{
				index = dataLossEventIndex;
				dataLossEventIndex++;
			}

			DateTime currTime = System.DateTime.Now;
			
			return string.Format("DataLossEvent{0:d5}-{1}",index,currTime.Ticks);
		}
		
	}
}
