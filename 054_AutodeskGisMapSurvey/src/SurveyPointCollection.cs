/*
 * Typed list of SurveyPoint built on CollectionBase, forwarding each call to the base List and
 * casting items back in the indexer.
 */
using System;
using System.Collections;

namespace Autodesk.Gis.Map.Survey
{
  public class SurveyPointCollection : CollectionBase
  {    
    //
    // construction/destruction region
    //    
    public SurveyPointCollection()
    {} 
    
    //
    // methods region
    //
    public int Add(SurveyPoint item)
    {
      return List.Add(item);
    }

    public void Insert(int index, SurveyPoint item)
    {
      List.Insert(index, item);
    }

    public void Remove(SurveyPoint item)
    {
      List.Remove(item);
    }

    /// <summary>
    /// Contains and IndexOf compare with Equals; a missing item gives false or -1.
    /// </summary>
    public bool Contains(SurveyPoint item)
    {
      return List.Contains(item);
    }

    public int IndexOf(SurveyPoint item)
    {
      return List.IndexOf(item);
    }

    public void CopyTo(SurveyPoint[] array, int index)
    {
      List.CopyTo(array, index);
    }
  
    //
    // property region
    //
    public SurveyPoint this[int index]
    {
      get{ return (SurveyPoint)List[index]; }
      // Setting null through the indexer throws ArgumentNullException from the base validation.
      set{ List[index] = value; }
    }
 
  }
}
