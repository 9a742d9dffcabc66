using System;
using System.Collections;
namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// Collection of SurveyPointGroup objects
    /// </summary>
	public class SurveyPointGroupCollection : CollectionBase
	{
        /// <summary>
        /// Constructor
        /// </summary>
		public SurveyPointGroupCollection()
		{
		}
        /// <summary>
        /// Adds a SurveyPointGroup to the collection
        /// </summary>
        /// <param name="item">A SurveyPointGroup</param>
        /// <returns>Returns the index of the SurveyPointGroup added</returns>
		public Int32 Add(SurveyPointGroup item)
		{
			// Every method is typed to SurveyPointGroup, which keeps other types out through this
			// API. The inner list itself is still untyped.
			return List.Add(item);
		}
        /// <summary>
        /// Inserts a SurveyPointGroup to the collection
        /// </summary>
        /// <param name="index">Index at which the SurveyPointGroup needs to be inserted</param>
        /// <param name="item">A SurveyPointGroup</param>
		public void Insert( Int32 index, SurveyPointGroup item )
		{
			// Valid indexes run from 0 to Count. Anything outside that range throws.
			List.Insert(index, item);
		}
        /// <summary>
        /// Removes a SurveyPointGroup from the collection
        /// </summary>
        /// <param name="item">A SurveyPointGroup</param>
		public void Remove(SurveyPointGroup item)
		{
			// Removes the first match found by Equals. An item that is not present throws
			// ArgumentException.
			List.Remove(item);
		}
        /// <summary>
        /// Checks whether a SurveyPointGroup is present 
        /// </summary>
        /// <param name="item">A SurveyPointGroup</param>
        /// <returns>Returns true if the SurveyPointGroup is present, false otherwise</returns>
		public Boolean Contains(SurveyPointGroup item)
		{
			return List.Contains(item);
		}
        /// <summary>
        /// Gets the index of the SurveyPointGroup parameter
        /// </summary>
        /// <param name="item">A SurveyPointGroup</param>
        /// <returns>Returns the index</returns>
		public Int32 IndexOf(SurveyPointGroup item)
		{
			// Returns -1 when the item is absent.
			return List.IndexOf(item);
		}
        /// <summary>
        /// Copies the collection to a SurveyPointGroup array
        /// </summary>
        /// <param name="array">SurveyPointGroup array</param>
        /// <param name="index">Index at which the SurveyPointGroups need to be inserted</param>
		public void CopyTo(SurveyPointGroup[] array, Int32 index)
		{
			// The array must have room from index onward for Count items.
			List.CopyTo(array, index);
		}
        /// <summary>
        /// A property used to get and set a SurveyPointGroup at a supplied index
        /// </summary>
		public SurveyPointGroup this[Int32 index]
		{
			// The cast always succeeds while items are added only through these typed members.
			get {return (SurveyPointGroup) List[index];}
			set {List[index] = value;}
		}
	}
}
