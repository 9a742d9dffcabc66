/*
 * Typed list of SurveyInstrumentDetails built on CollectionBase; each method forwards to the base
 * List, and the indexer casts items back.
 */
using System;
using System.Collections;

namespace Autodesk.Gis.Map.Survey
{
  public class SurveyInstrumentDetailsCollection : CollectionBase
  {    
    //
    // construction/destruction region
    //    
    public SurveyInstrumentDetailsCollection()
    {}
 
    //
    // methods region
    //
    public int Add(SurveyInstrumentDetails item)
    {
      // Adding null throws ArgumentNullException from the base validation; otherwise the new index
      // is returned.
      return List.Add(item);
    }

    public void Insert(int index, SurveyInstrumentDetails item)
    {
      List.Insert(index, item);
    }

    public void Remove(SurveyInstrumentDetails item)
    {
      // Removal matches by Equals and, through CollectionBase, throws ArgumentException when the
      // item is absent.
      List.Remove(item);
    }

    public bool Contains(SurveyInstrumentDetails item)
    {
      return List.Contains(item);
    }

    public int IndexOf(SurveyInstrumentDetails item)
    {
      return List.IndexOf(item);
    }

    public void CopyTo(SurveyInstrumentDetails[] array, int index)
    {
      List.CopyTo(array, index);
    }
  
    //
    // property region
    //
    public SurveyInstrumentDetails this[int index]
    {
      get{ return (SurveyInstrumentDetails)List[index]; }
      set{ List[index] = value; }
    }
 
  }
}
