using System.Collections;
using System.Globalization;

namespace Autodesk.AutoCAD.Customization
{
	internal class UIDTable
	{
		/// <summary>
		/// Maps element UIDs to elements; the initial capacities are only sizing hints.
		/// </summary>
		private Hashtable m_uidTable = new Hashtable(5000);
		/// <summary>
		/// Holds the highest number seen or issued per prefix, so new IDs start above it.
		/// </summary>
		private Hashtable m_lastIDForPrefixTable = new Hashtable(50);
		/// <summary>
		/// String IDs for translatable text, all under the "XLS" prefix.
		/// </summary>
		private Hashtable m_stringIds = new Hashtable(2000);

		public UIDTable() { }

		internal delegate void UIDTableEventHandler(object item, string elementID);
		private UIDTableEventHandler m_newUIDGeneratedHandler;

		internal event UIDTableEventHandler OnNewUIDGenerated
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			add
			{
				m_newUIDGeneratedHandler += value;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			remove
			{
				m_newUIDGeneratedHandler -= value;
			}
		}

		public CustomizationElement this[string uid]
		{
			get
			{
				return (CustomizationElement)this.m_uidTable[uid];
			}
			set
			{
				this.m_uidTable[uid] = value;
			}
		}


		public bool Contains(string uid)
		{
			return this.m_uidTable.Contains(uid);
		}


		public void Remove(string uid)
		{
			if (uid != null)
				this.m_uidTable.Remove(uid);
		}


		public string IssueUID(string proposedUID, string prefix, CustomizationElement item)
		{
			CustomizationElement existingItem = null;
			if (proposedUID != null && proposedUID.Length > 0)
			{
				existingItem = (CustomizationElement)this.m_uidTable[proposedUID];
				// Returning the same UID for the same element makes repeat calls harmless.
				if (existingItem == item)
				{
					return proposedUID;
				}
				if (existingItem == null)
				{
					// A free proposed UID is accepted as is; if it has the form prefix_number, the
					// counter is raised so later IDs do not collide with it.
					int i = TryParseID(prefix, proposedUID);
					if (i >= 0)
					{
						RecordLastID(prefix, i);
					}
					this.m_uidTable.Add(proposedUID, item);
					return proposedUID;
				}
			}
			return GenerateNewID(this.m_uidTable, prefix, item);
		}


		private int TryParseID(string prefix, string uid)
		{
			// Example: prefix "WSR" and uid "WSR_0012" give 12; "WSR_x" or another prefix gives
			// -1.
			if (uid != null && uid.StartsWith(prefix + "_"))
			{
				int n = -1;
				if (int.TryParse(uid.Substring(uid.LastIndexOf("_") + 1), NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, out n))
					return n;
				return -1;
			}
			return -1;
		}

		// Called when a string id (#nnn) from a file is allocated.....
		private void RecordLastID(string prefix, int number)
		{
			object obj = this.m_lastIDForPrefixTable[prefix];
			if (obj == null)
			{
				this.m_lastIDForPrefixTable.Add(prefix, number);
			}
			else if ((int)obj < number)
			{
				this.m_lastIDForPrefixTable[prefix] = number;
			}
		}

		// Guaranteed to generate a unique ID by iterating until no item in the idTable
		// has the same string value as the getID.
		private string GenerateNewID(Hashtable idTable, string prefix, object item)
		{
			object lastNumber = this.m_lastIDForPrefixTable[prefix];
			int number = 0;
			if (lastNumber != null)
			{
				number = (int)lastNumber;
			}
			string newID;

			// Otherwise generate a new unique ID within this UIDTable.
			do
			{
				++number;
				if (number < 9999)
				{
					newID = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}_{1:D4}", prefix, number);
				}
				else
				{
					newID = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}_{1:D8}", prefix, number);
				}
			} while (idTable[newID] != null);

			this.m_lastIDForPrefixTable[prefix] = number;
			idTable.Add(newID, item);
			if (m_newUIDGeneratedHandler != null)
				m_newUIDGeneratedHandler(item, newID);
			return newID;
		}


		private void PostProcessID(Hashtable idTable, string id, string prefix, object item, bool allowDuplicates)
		{
			if (id == null)
				return;

			// First catch any #### values that are coming from the registry
			// so we don't accidentally generate new ids on top of them later.

			int number = TryParseID(prefix, id);
			if (number >= 0)
			{
				RecordLastID(prefix, number);
			}


			// Then we check our own id generation by storing the id in a hashtable
			// to ensure that we don't generate it later for another object.
			object existingObj = idTable[id];
			// String IDs may be shared by many strings, so duplicates are not recorded; the number
			// is still counted.
			if (existingObj == item || allowDuplicates)
			{
				return;
			}

			// The first element to claim an ID keeps it; later ones with the same ID are not
			// recorded.
			if (!idTable.ContainsKey(id))
			{
				idTable.Add(id, item);
			}
		}

		public void PostProcessElement(CustomizationElement item)
		{
			PostProcessID(this.m_uidTable, item.ElementID, item.GetUIDPrefix(), item, false);
		}

		public void PostProcessXlateString(XlateString str)
		{
			if (str == null)
				return;

			PostProcessID(this.m_stringIds, str.UID, "XLS", str, true); // Here, duplicates are allowed!
		}

		public string IssueStringID(object xlateString)
		{
			// Always a new ID, even if the same string already has one.
			return GenerateNewID(this.m_stringIds, "XLS", xlateString);
		}
	}

}
