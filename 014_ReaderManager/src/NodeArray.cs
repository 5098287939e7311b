/*
 * Typed list of ReaderNode objects that GlobalParam scans for duplicate addresses and node
 * numbers. AddNewNode creates each node itself rather than taking one in, and nodes can be removed
 * by index, by ReaderID, or all at once, working back from the end.
 */
using System;
using System.Collections;
namespace ReaderManager
{
	/// <summary>
	/// Summary description for Nodes.
	/// </summary>
	public class NodeArray : System.Collections.CollectionBase
	{
		private int iNodeCount;
		public NodeArray()
		{
			iNodeCount = 0;
		}
		public ReaderNode this[int Index]
		{
			get
			{
				return (ReaderNode)base.List[Index];
			}
		}
		public ReaderNode AddNewNode()
		{
			ReaderNode ArrayMember = new ReaderNode();
			base.List.Add(ArrayMember);
			iNodeCount += 1;
			return ArrayMember;
		}

		public bool RemoveNode(int Index)
		{
			if (Index >= 0 && Index < base.Count)
			{
				base.List.RemoveAt(Index);
				iNodeCount -= 1;
				return true;
			}
			else
			{
				// An index outside 0 to Count-1 throws instead of returning false, so a returned
				// value is always true.
				throw (new System.IndexOutOfRangeException("Gateway array index is out of range"));
			}
		}

		public bool RemoveAll()
		{
			int iArrayCount = base.List.Count;
			if (iArrayCount > 0)
			{
				// Removing from the last index down keeps every remaining index valid.
				for (int i = iArrayCount - 1; i >= 0; i--) 
					RemoveNode(i) ;
			}
			iNodeCount = 0;
			return true;
		}

		public int NodeCount
		{
			get
			{
				return base.List.Count;
			}
		}

		public void RemoveNode(string ReaderID)
		{
			ReaderNode rd = new ReaderNode();
			// Only the first node with a matching ReaderID is removed, and a ReaderID with no
			// match changes nothing.
			for (int i = 0; i < base.List.Count; i++)
			{
				rd = (ReaderNode)base.List[i];
				if (rd.ReaderID == ReaderID)
				{
					RemoveNode(i);
					break;
				}
			}
		}
	}
}
