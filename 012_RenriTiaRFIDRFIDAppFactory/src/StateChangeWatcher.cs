using System.Collections;

using RenriTia.Core.KTElement;
namespace RenriTia.RFID.RFIDAppFactory
{
	/// <summary>
	/// Tracks per-application state so that callers can poll for only the applications whose state
	/// changed since the last check.
	/// </summary>
	public class StateChangeWatcher
	{
		private bool isStateChanged;
		private Hashtable appStateHash;
		/// <summary>
		/// Structure to store the application State 
		/// </summary>
		private struct AppStateInfo
		{
			public bool isStateChanged;
			public KTElementStates elementState;
			public AppStateInfo( KTElementStates elementState )
			{
				this.isStateChanged = false;
				this.elementState = elementState;
			}
		}
		/// <summary>
		/// Default constructor.
		/// </summary>
		public StateChangeWatcher()
		{
			appStateHash = new Hashtable();
		}
		
		/// <summary>
		/// Stores the application's state and marks it changed when it differs from the last one
		/// (a new application counts as changed).
		/// </summary>
		public void SetAppState( string appId, KTElementStates elementState )
		{
			object lastState = appStateHash[appId];
			if( lastState != null && ((AppStateInfo)lastState).elementState == elementState )
			{
				return;
			}
			AppStateInfo appState = new AppStateInfo( elementState );
			appState.isStateChanged = true;
			appStateHash[appId] = appState;
			isStateChanged = true;
		}

		public void RemoveApp( string appId )
		{
			appStateHash.Remove( appId );
		}
		
		/// <summary>
		/// If the state is changed then it returns true and sets the
		/// hash table which has stored the changed application with
		/// present state.
		/// </summary>
		/// <param name="changedAppsHash">
		///		Hash table object to store the modified state.
		/// </param>
		/// <returns> true, if there is any change in the application state.</returns>
		public bool CheckState( out Hashtable changedAppsHash )
		{
			// Stays null when false is returned, so callers must test the result before using the
			// table.
			changedAppsHash = null;
			// If there is no change in the state then return false.
			if( !isStateChanged )
			{
				return false;
			}
			// If there is any change in the state then initialize 
			// a new hashtable object
			changedAppsHash = new Hashtable();
			// Enumerator object to get the present information of the
			// applications; it runs over a copy, as the loop writes to the table.
			IDictionaryEnumerator enumerator = ((Hashtable)appStateHash.Clone()).GetEnumerator();
			
			// while elements are exist in the hash table.
			while( enumerator.MoveNext() )
			{
				// Assign the AppStateInfo object
				AppStateInfo appState = (AppStateInfo)enumerator.Value;
				
				// AppStateInfo is a struct, so clearing the flag on the copy alone changes
				// nothing; the copy is written back below.
				if( appState.isStateChanged )
				{
					// Add the changed object to the hash table
					changedAppsHash.Add( enumerator.Key, appState.elementState );
					// reset the isSateChanged to false.
					appState.isStateChanged = false;
					// Store the modified object into the hash table.
					appStateHash[enumerator.Key] = appState;
				} //if
			} //while
			// Since the value is calculated reset the flag to false
			isStateChanged = false;
			// Return true, if there is any change in the state.
			return true;
		} //CheckState()
	} //class StateChangeWatcher 
} //namespace RenriTia.RFID.RFIDAppFactory
