/*
 * Typed list of SurveyGPSAntennaDetails over CollectionBase; every method forwards to the base
 * List, and the indexer casts back. Adding null throws ArgumentNullException and removing an
 * absent item throws ArgumentException, both from the base validation.
 */
using System;
using System.Collections;

namespace Autodesk.Gis.Map.Survey
{
  public class SurveyGPSAntennaDetailsCollection : CollectionBase
  {    
    //
    // construction/destruction region
    //    
    public SurveyGPSAntennaDetailsCollection()
    {} 
    
    //
    // methods region
    //
    public int Add(SurveyGPSAntennaDetails item)
    {
      // Returns the index at which the item was stored.
      return List.Add(item);
    }

    public void Insert(int index, SurveyGPSAntennaDetails item)
    {
      List.Insert(index, item);
    }

    public void Remove(SurveyGPSAntennaDetails item)
    {
      List.Remove(item);
    }

    public bool Contains(SurveyGPSAntennaDetails item)
    {
      return List.Contains(item);
    }

    public int IndexOf(SurveyGPSAntennaDetails item)
    {
      return List.IndexOf(item);
    }

    public void CopyTo(SurveyGPSAntennaDetails[] array, int index)
    {
      List.CopyTo(array, index);
    }
  
    //
    // property region
    //
    public SurveyGPSAntennaDetails this[int index]
    {
      get{ return (SurveyGPSAntennaDetails)List[index]; }
      set{ List[index] = value; }
    }
  }
}
