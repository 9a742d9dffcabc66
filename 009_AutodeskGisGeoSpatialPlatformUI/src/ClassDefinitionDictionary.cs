/*
 * Typed wrapper over DictionaryBase that maps string keys to ClassDefinition objects, with each
 * member forwarding to the inner Dictionary.
 */
using System;
using System.Collections;
using OSGeo.FDO.Schema;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	/// <summary>
	/// ClassDefinitionDictionary provides a friendlier output interface for 
	/// the DictionaryBase class.
	/// </summary>
    
	public class ClassDefinitionDictionary : DictionaryBase
	{ 
		public ClassDefinition this[string key]
		{
			get
			{
				// A missing key gives null here, as does a stored value that is not a
				// ClassDefinition.
				return (Dictionary[key] as ClassDefinition);
			}
			set
			{
				Dictionary[key] = value;
			}
		}		
        
		public bool Contains(string key)
		{
			return Dictionary.Contains(key);
		}
        
		public void Remove(string key)
		{
			Dictionary.Remove(key);
		}
        
		public ICollection Keys
		{
			get
			{
				return Dictionary.Keys;
			}
		}
        
		public ICollection Values
		{
			get
			{
				return Dictionary.Values;
			}
		}
        
		/// <summary>
		/// Unlike the indexer setter, which replaces, Add throws if the key already exists.
		/// </summary>
		public void Add(string key, ClassDefinition value)
		{
			Dictionary.Add(key, value);
		}
	}
}
