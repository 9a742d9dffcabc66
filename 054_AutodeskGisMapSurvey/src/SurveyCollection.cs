/*
 * A list of Survey objects built on CollectionBase, whose inner List does the storage. Each member
 * passes straight through to that list, so indexes, ordering and duplicates behave exactly as in
 * the underlying list.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

namespace Autodesk.Gis.Map.Survey
{
   public class SurveyCollection : System.Collections.CollectionBase
   {
      #region Constructors

      public SurveyCollection()
         : base()
      {
      }

      #endregion

      #region Public methods

      public int Add(Survey item)
      {
         // Returns the position the item was stored at.
         return this.List.Add(item);
      }

      public void Insert(int index, Survey item)
      {
         List.Insert(index, item);
      }

      public void Remove(Survey item)
      {
         List.Remove(item);
      }

      public bool Contains(Survey item)
      {
         return List.Contains(item);
      }

      public int IndexOf(Survey item)
      {
         return List.IndexOf(item);
      }

      public void CopyTo(Survey[] array, int index)
      {
         List.CopyTo(array, index);
      }

      #endregion

      #region Public properties

      public Survey this[int index]
      {
         get
         {
            // The indexer casts on read, so an out-of-range index throws from the underlying list.
            return (Survey)this.List[index];
         }
         set
         {
            this.List[index] = value;
         }
      }

      #endregion
   }
}
