/*
 * Holds GateWay objects in a CollectionBase list; RemoveGateway deletes each gateway's child nodes
 * from the global lists before dropping it, and throws for an index outside the list.
 */
using System; 
using System.Collections;

namespace ReaderManager 
{ 
  public class GatewayArray : CollectionBase 
  { 
    private int iGWCount = 0;

    public GatewayArray()
    { }
    public GateWay this[int Index] 
    {
      get { return (GateWay) List[Index]; }
    }    
    public GateWay AddGateway() 
    {
        GateWay gw = new GateWay();
        List.Add(gw);
        iGWCount++;
        return gw;

    } 
    public bool RemoveGateway(int Index)  
    { 
      if( ((Index >= 0) && (Index < List.Count))) 
       { 
         GateWay gw= (GateWay) List[Index];
         gw.DeleteNodes();
         List.RemoveAt(Index);
         return true;
       } 
      else 
        throw new System.IndexOutOfRangeException("Gateway array index is out of range");
    }
    public bool RemoveAll() 
    {
      int i = List.Count;
      if (i > 0)
      {
          // Removes from the last index down, so each removal leaves the indices still to visit
          // unchanged.
          for (int j = i - 1; j >= 0; j--)
             RemoveGateway(j);
      }
      iGWCount = 0;
      return true;
    }
  }
} 
