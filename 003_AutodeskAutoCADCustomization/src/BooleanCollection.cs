/*
 * Wraps an object and a list of member-name and label pairs, and reads or writes bool fields of
 * that object by name through reflection. ToString joins the labels of items whose field is true
 * with commas, so A true, B false and C true give "A,C".
 */
using System;
using System.Collections;
using System.Reflection;

namespace Autodesk.AutoCAD.Customization
{
	public class BooleanCollection : CollectionBase
	{
		private object m_obj;
		/// <summary>
		/// Matches members of any visibility, static or instance, with the name compared
		/// case-insensitively.
		/// </summary>
		private const BindingFlags memberAccess = (BindingFlags.Static | 
													BindingFlags.Public | 
													BindingFlags.Instance | 
													BindingFlags.NonPublic | 
													BindingFlags.IgnoreCase);

		public BooleanCollection(object obj)
		{
			m_obj = obj;
		}

		public void Add(string memberName, string label)
		{
			// The local is assigned without new, so the item is a value type and List holds a
			// boxed copy.
			BooleanCollectionItem item;

			item.memberName = memberName;
			item.label = label;

			List.Add(item);
		}
        
        public BooleanCollectionItem this[int index]
		{
			get{ return (BooleanCollectionItem)this.List[index]; }
		}

		public override string ToString()
		{
			string str = "";			

			int itemCount = this == null ? 0 : this.Count;

			if (0 < itemCount)
			{
				for (int i = 0; i < itemCount; i++)
				{
					if (this.GetValue(i))
					{	
						if (0 < str.Length)
							str+=",";
						str+=this[i].label;
					}
				}
			}

			return str;
		}

		public bool GetMemberValue(string memberName)
		{
			Type objType = m_obj.GetType();

			MemberInfo[] foundMembers = objType.GetMember(memberName, memberAccess);

			// Uses the first matching member, which must be a bool field; anything else fails on
			// the cast.
			bool result = (bool) ((FieldInfo)foundMembers[0]).GetValue(m_obj);
			return result;
		}

		private void SetMemberValue(string memberName, object newValue)
		{
			Type objType = m_obj.GetType();

			MemberInfo[] foundMembers = objType.GetMember(memberName, memberAccess);

			FieldInfo foundField = (FieldInfo)foundMembers[0];
			foundField.SetValue(m_obj,newValue);
		}

		public bool GetValue(int i)
		{
			return this.GetMemberValue(this[i].memberName);
		}

		public void SetValue(int i, bool newValue)
		{
			this.SetMemberValue(this[i].memberName, newValue);
		}
	}
}
