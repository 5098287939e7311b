using System;
using System.Collections;
using System.Configuration;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Remoting.Channels.Tcp;

using RenriTia.RFID;
using RenriTia.RFID.EMS;

namespace RFIDFilterExample
{
	// Delegate used to display event messages locally.
	// This will just print the message to the Console.  
	public delegate void LocalEventHandler(string str);


	// This class implements the Filter Events
	class RFIDFilterEvent
	{
		#region Private Members

		private IRFIDFilterFactory	filterFactory			= null;
		private IRFIDFilter			filter					= null;

		private RFIDEventHandler	filterEventHandler	    = null;
		private LocalEventHandler	localEventHandler   	= null;

		private string              selectedfilterId     = "";

		#endregion Private Members
		

		#region Public Methods
		public RFIDFilterEvent()
		{
		}

		private string[]  GetFilters()
		{
			return ( (filterFactory != null) ? filterFactory.GetFilters () : null);
		}


		private bool  SelectFilter()
		{
			selectedfilterId	=	"";
                  
			Console.WriteLine("Connecting to RFID Servers...");

			string []	filterIds = GetFilters ();

			if (filterIds == null || filterIds.Length == 0)
			{
				Console.WriteLine("No provisioned filters available.\nGoto RFID Admin Console to provision a filter.");
				Console.WriteLine();
				Console.WriteLine("Press any key to continue...");
				Console.ReadLine ();
				return false;
			}

			bool	validInput = false;

			do
			{
				Console.WriteLine("Available filters are : ");
				Console.WriteLine();

				int j = 0;
			
				foreach(string  filterId in filterIds)
				{
					Console.Write((++j) + ". " + filterId);
					Console.WriteLine();
				}

				Console.Write((++j) + ". Exit");
				Console.WriteLine();
				Console.WriteLine();
                
				Console.Write("Select a filter (1 - {0}) : ", filterIds.Length );

				selectedfilterId		=	"";
				
				int selFilter = 0;

				validInput = GetIntInput (out selFilter, 1, filterIds.Length + 1);

				if (validInput && selFilter <= filterIds.Length)
					selectedfilterId	=	filterIds[selFilter - 1];

			}	while (validInput == false);

			return (selectedfilterId.Equals(string.Empty) ? false : true);
		}

		private bool GetIntInput (out int selInt, int min, int max)
		{
			selInt = 0;
			string line = Console.ReadLine();
			if (line != null)
			{
				line = line.Trim ();
				if (line == "")
					return false;

				try
				{
					selInt = int.Parse (line);
				}
				catch (FormatException)
				{
					selInt = 0;
					Console.WriteLine ("Invalid input.");
					return false;
				}
				catch (OverflowException)
				{
					selInt = 0;
					Console.WriteLine ("Invalid input.");
					return false;
				}
                
				if (selInt > max || selInt < min)
				{
					Console.WriteLine ("Invalid input.");
					Console.ReadLine ();
					return false;
				}
			}
			return true;
		}
		

		//
		//	This is the handler that will be executed when filter 
		//	events are received from the server.
		//
		private void HandlerOne(object sender, RFIDEventArgs args)
		{
			try
			{
				string           msg       = "";

				if (args != null)
				{
					RFIDFilterEventArgs  filterArgs   = (RFIDFilterEventArgs)args;
					Hashtable            htParams     = filterArgs.ParamHash;

					if (htParams != null)
					{
						object echoKey, statusKey, errorCodeKey, errorDescriptionKey;
						echoKey = statusKey = errorCodeKey = errorDescriptionKey = null;
						foreach (DictionaryEntry  param in htParams)
						{
							string key = param.Key.ToString ();
							switch (key)
							{
								case "CommandEcho":
									echoKey = param.Key;
									break;
								case "ExecuteStatus":
									statusKey = param.Key;
									break;
								case "ErrorCode" :
									errorCodeKey = param.Key;
									break;
								case "ErrorDescription":
									errorDescriptionKey = param.Key;
									break;
								default :
									break;
							}

						}
						if (filterArgs.Action == PacketAction.Send)
							msg = filter.DisplayCmdParameters (filterArgs.ReaderId, "Command sent : ", htParams);
						else if (filterArgs.Action == PacketAction.Response)
						{
							if (echoKey != null)
								msg = filter.DisplayCmdParameters (filterArgs.ReaderId, "Response received : ", htParams);
							else if (statusKey != null)
							{
								ExecuteStatus execStatus = (ExecuteStatus)htParams [statusKey];
								msg = execStatus.ToString ();
                  
								msg += "\r\n";

								if (errorCodeKey != null)
								{
									EMSCommandErrors	cmderror  = (EMSCommandErrors)htParams[ errorCodeKey ];

									msg += ("Error Code : " + cmderror);
									msg  += "\r\n";
								}

								if (errorDescriptionKey != null)
								{
									string	  errstr  = (string)htParams[ errorDescriptionKey ];
						
									msg	+= ("Error Description : " + errstr);
									msg  += "\r\n";
								}
							}
						}
					}
					else
					{
						Exception  ex    = filterArgs.Exception;

						if (ex != null)
							msg = ex.Message;
					}
				}
				
				// Execute the localEventHandler with the msg.
				if (localEventHandler != null)
				{
					localEventHandler( msg );
				}

				Console.WriteLine("Press any key to exit the program...");
				Console.WriteLine();
            }
			catch (Exception exp)
			{
				if (localEventHandler != null )
					localEventHandler ( exp.ToString () );
			}

		}


		// This is the method that is actually called by the LocalEventHandler,
		// it just dsiplays the String.
		private void DisplayEventData(string str)
		{
			try
			{
				Console.WriteLine(str);	
			}
			catch(Exception exp)
			{
				Console.WriteLine("Error while displaying the event data ");
				Console.WriteLine(exp.Message);	
			}
		}


		public bool GetFilterFactory()
		{
			try
			{
				//
				// This reads from the config file and specifies the server 
				// name, tcp port , uri and connection protocol to use if needed
				//
                string	protocol	=	ConfigurationSettings.AppSettings["Protocol"];
				string	hostName	=	ConfigurationSettings.AppSettings["HostName"];
                string	baseport	=	ConfigurationSettings.AppSettings["RemotePort"];
                string	uri			=	ConfigurationSettings.AppSettings["URI"];
				string	hostPortName	=	ConfigurationSettings.AppSettings["HostPort"];
				int		hostport    = 0;

				Console.WriteLine("Connecting to RFID Server - " + hostName + "...");

                hostport = Convert.ToInt32(hostPortName);

				BinaryClientFormatterSinkProvider  clientProvider = null;
				BinaryServerFormatterSinkProvider  serverProvider = new BinaryServerFormatterSinkProvider ();

				serverProvider.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full;
				
				IDictionary props = new Hashtable ();
				props ["port"]	=	hostport;
				props ["typeFilterLevel"] = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full;
				props ["name"]	=	 hostPortName;

				// choose the channel
				TcpChannel 	tcpChannel	=	new	TcpChannel ( props, clientProvider, serverProvider);

				ChannelServices.RegisterChannel(tcpChannel);
 
				// construct the remoting URL 

				string	remoteUrl	=	protocol + "://" + hostName + ":" + baseport + "/" + uri;

				filterFactory	=	(IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory),remoteUrl);

				try 
				{
					filterFactory.GetFilters ();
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
			catch (Exception exp)
			{
				Console.WriteLine(exp.Message);
				Console.ReadLine();
				return false;
			}
		}

		public bool	ConnectFilter ()
		{
			// Create a filter for the selected filter id.
			try
			{
				// First select the filter
				if (SelectFilter () == false)
					return false;

				filter		  =   filterFactory.GetFilter (selectedfilterId);

				Console.WriteLine("Successfully connected to the filter : " + selectedfilterId);
				Console.WriteLine ();

			}
			catch (Exception ex) 
			{
				Console.WriteLine ("Unable to connect to the filter : " + selectedfilterId);
				Console.WriteLine (ex.Message);
				Console.WriteLine("Press any key to continue...");
				Console.ReadLine ();
				return false;
			}

			return true;

		}

		public void   EnableFilter ()
		{
			
			filterFactory.GetFilter (selectedfilterId);
            
			Console.WriteLine("Press any key to exit the program...");
			Console.WriteLine();
            
			// Wait for the user to hit <Return> or CTRL + C to quit
			Console.ReadLine();
		}

		public void	DisableFilter ()
		{
			//Disable the filter
			filterFactory.DisableFilter (selectedfilterId);
		}


		public void  AddLocalEventHandler ()
		{
			// Add in the delegate to the localEventHandler
			localEventHandler += new LocalEventHandler (DisplayEventData);

		}
		
		public bool	 RegisterFilterEvents ()
		{
			if (filter != null)
			{
				// Initialize the eventHandler to be invoked after a event is arrived
				filterEventHandler	= EventWrapper.Create (new RFIDEventHandler (HandlerOne));

				// Add OnAggregateEventReceived event.
				filter.OnAggregateEventReceived	  += filterEventHandler;

				// Add OnPassThroughEventReceived event.
				filter.OnPassThroughEventReceived += filterEventHandler;
						
				// Add OnFilterEventException event.
				filter.OnFilterEventException	  += filterEventHandler;

				return true;
			}
			else
				return false;
		}

		public bool UnregisterFilterEvents ()
		{
			if (filter != null)
			{
				// Initialize the eventHandler to be invoked after a event is arrived
				filterEventHandler	= EventWrapper.Create (new RFIDEventHandler (HandlerOne));

				// Remove OnAggregateEventReceived event.
				filter.OnAggregateEventReceived	  -= filterEventHandler;

				// Remove OnPassThroughEventReceived event.
				filter.OnPassThroughEventReceived -= filterEventHandler;
						
				// Remove OnFilterEventException event.
				filter.OnFilterEventException	  -= filterEventHandler;

				filterEventHandler	= null;

				return true;
			}
			else
				return false;
		}


		#endregion Public methods


		[STAThread]
			static void Main(string[] args)
		{
			try
			{
			   RFIDFilterEvent  filterEvent  = new RFIDFilterEvent ();

				// Connect to the RFID Filter factory
				filterEvent.GetFilterFactory ();

				// Connect to the RFID filter and Get Filter object
				if ( filterEvent.ConnectFilter () == true)
				{
					// Register to receive  RFID Filter Events
					filterEvent.RegisterFilterEvents ();
      
					// Add a local event handler that prints the event messages.
					filterEvent.AddLocalEventHandler ();
      
					// Wait until user press key to quit the program
					filterEvent.EnableFilter ();
      
					//Disable the filter
					filterEvent.DisableFilter ();

					filterEvent.UnregisterFilterEvents ();

				}


			}
			catch (Exception exp)
			{
				Console.WriteLine(exp.Message);
				
				Console.WriteLine("Press any key ...");
				Console.ReadLine();
			}
		}

	}
}
