using System;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography;

namespace Autodesk.AutoCAD.Customization
{
    // code-generation class
    // parser class to serialize and deserialize 
    // ModificationItem and CustomizationModifcation class objects
    internal class CUIXParser : System.Xml.Serialization.XmlSerializer
    {
        /// <summary>
        /// The one instance filled by Deserialize and returned from it; a parser is tied to a
        /// single CustomizationModification.
        /// </summary>
        private CustomizationModification _cm;

        public static FileVersion currentFileVersion;

        public CUIXParser(CustomizationModification cm)
        {
            _cm =  cm;
        }

        #region Parser inherited methods
        /// <summary>
        /// IsParsing is kept true while reading, so collection inserts made by the reader do not
        /// mark the file dirty. The finally clears it even when parsing throws.
        /// </summary>
        protected override object Deserialize(XmlSerializationReader reader)
        {
            try
            {
                // The override of CreateReader makes the cast to XmlSerializationReader2 hold.
                _cm.IsParsing = true;
                ((XmlSerializationReader2)(object)reader).Read_CustMod(_cm);
            }
            finally
            {
                _cm.IsParsing = false;
            }
            return _cm;
        }

        protected override XmlSerializationReader CreateReader()
        {
            return new XmlSerializationReader2();
        } // end CreateReader()

        protected override void Serialize(object value, System.Xml.Serialization.XmlSerializationWriter writer)
        {
            ((XmlSerializationWriter2)(object)writer).Write_CustMod(value);
        }

        protected override System.Xml.Serialization.XmlSerializationWriter CreateWriter()
        {
            return new XmlSerializationWriter2();
        }

        #endregion
    }// end CUIXSerializer class



    internal class XmlSerializationWriter2 : System.Xml.Serialization.XmlSerializationWriter
    {
        private void NullStatement() { }

        #region for now these methods/members are here to register cuix element types to deserializer
        protected override void InitCallbacks()
        {
        }
        #endregion

        #region Code Gen Methods
        /// <summary>
        /// Method to write serialized representation of cuix object 'o'
        /// using the standard XmlSerializer framework
        /// </summary>
        /// <param name="o">object to serialize</param>
        public void Write_CustMod(object o)
        {
            WriteStartDocument();
            // The comment is written before the root element, even when the object is null.
            Writer.WriteComment("Cuix_edit_warning");
            if (o == null)
            {
                WriteEmptyTag("CustModification", null);
                return;
            }
            TopLevelElement();
            // Writes Adds, then Removes, then Modifications, all under the same "Modification"
            // tag. The reader sorts them back by their Action value, so the file order is not
            // needed to restore them.
            Write1_CustMod("CustModification", null, (CustomizationModification)o, false, false);
        }

        // This method handles serializing our class 
        // CustomizationModification into CUIX
		// we dont have a namespace so we set it to null
        private void Write1_CustMod(string n, string ns, CustomizationModification o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable) WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                // Only the exact type is accepted; a subclass throws an unknown-type exception.
                System.Type t = o.GetType();
                // put in so we dont get unreferenced var errors
                if (t == typeof(CustomizationModification))
                {
                    // do nothing
                    NullStatement();
                }
                else
                    throw CreateUnknownTypeException(o);
            }

            WriteStartElement(n, ns, o);
            // write the attributes for the root element
            // -- they are in no particular order for right now
            WriteAttribute("MenuGroupName", "", ((CustomizationModification)o).MenuGroupName);
            WriteAttribute("MenuGroupDisplayName", "", ((CustomizationModification)o).MenuGroupDisplayName);
            
            if (((CustomizationModification)o).Adds != null)
            {
                for (int i = 0; i < ((CustomizationModification)o).Adds.Count; i++)
                {
                    Write5_AddItem("Modification", null, ((CustomizationModification)o).Adds[i], false, false);// note we use the tag of m_adds to correspond with the cuix and FA schema
                }
            }
            if (((CustomizationModification)o).Removes != null)
            {
                for (int i = 0; i < ((CustomizationModification)o).Removes.Count; i++)
                {
                    Write3_RemoveItem("Modification", null, ((CustomizationModification)o).Removes[i], false, false);// note we use the tag of m_removes to correspond with the cuix and FA schema
                }
            }
            if (((CustomizationModification)o).Modifications != null)
            {
                for (int i = 0; i < ((CustomizationModification)o).Modifications.Count; i++)
                {
                    Write4_ModificationItem("Modification", null, ((CustomizationModification)o).Modifications[i], false, false);// note we use the tag of m_mods to correspond with the cuix and FA schema
                }
            }
            WriteEndElement(o);

        }// end 1st serializer

        // serializes a cuix REMOVE item to its quasi xml rep.
        // this serializer simply takes the ModificationItem
        // removes items and returns the serialized version.
        private void Write3_RemoveItem(string n, string ns, ModificationItem o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable) WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                System.Type t = o.GetType();
                // put in so we dont get unreferenced var errors
                if (t == typeof(ModificationItem))
                {
                    // do nothing
                    NullStatement();
                }
                else
                    throw CreateUnknownTypeException(o);
            }

            WriteStartElement(n, ns, o);

            // Enum names are written as text; Read_Action parses them back with Enum.Parse, so
            // renaming an enum member breaks existing files.
            WriteElementString("Action", o.ModAction.ToString());	// Enums require you to make a string out of it

            WriteElementString("Item", o.ElementID);

            WriteEndElement(o);
        }

        // serializes a cuix MODIFIED item to its quasi xml rep.
        // this serializer simply takes the ModificationItem
        // modified items and returns the serialized version.
        private void Write4_ModificationItem(string n, string ns, ModificationItem o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable) WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                System.Type t = o.GetType();
                // put in so we dont get unreferenced var errors
                if (t == typeof(ModificationItem))
                {
                    // do nothing
                    NullStatement();
                }
                else
                    throw CreateUnknownTypeException(o);
            }

            WriteStartElement(n, ns, o);

            // we have to write the strings for the enums on our own
            WriteElementString("Action", o.ModAction.ToString());	// Enums require you to make a string out of it

            WriteElementString("Item", o.ElementID);

            WriteEndElement(o);
        }

        // serializes a cuix ADD item to its quasi xml rep.
        // this serializer simply takes the ModificationItem
        // adds and returns the serialized version.
        private void Write5_AddItem(string n, string ns, ModificationItem o, bool isNullable, bool needType)
        {
            if (o == null)
            {
                if (isNullable) WriteNullTagLiteral(n, ns);
                return;
            }
            if (!needType)
            {
                System.Type t = o.GetType();
                // put in so we dont get unreferenced var errors
                if (t == typeof(ModificationItem))
                {
                    // do nothing
                    NullStatement();
                }
                else
                    throw CreateUnknownTypeException(o);
            }

            WriteStartElement(n, ns, o);

            // we have to write the strings for the enums on our own
            WriteElementString("Action", o.ModAction.ToString());

            WriteElementString("Item", o.ElementID);

            // Only add entries carry Container and InsertAfter; remove and modify entries write
            // Action and Item only.
            WriteElementString("Container", o.ContainerID);

            WriteElementString("InsertAfter", o.InsertAfter);

            WriteEndElement(o);
        }
        #endregion
    }// end code-gen class XmlSerializationWriter2



    internal class XmlSerializationReader2 : System.Xml.Serialization.XmlSerializationReader
    {
        #region Member Variable Declarations
        // variables for all of our customization model obkects
        private string id1_CustMod;

		private string id2_Modification;
		private string id3_Item;
		private string id4_Action;
		private string id5_InsertAfter;
        private string id6_Container;
        #endregion

        private void NullStatement() { }

        #region for now these methods/members are here to register cuix element types to deserializer
        protected override void InitCallbacks()
		{
		}
        #endregion

        #region Code Gen Methods
		public void Read_CustMod(CustomizationModification o)
		{
			// if our current node is an element, deserialize it
			Reader.MoveToContent();
			if (Reader.NodeType == System.Xml.XmlNodeType.Element)
			{
				// The comparison is by reference; it works only because the name table returns the
				// same string instance that InitIDs stored.
				if ((object)Reader.LocalName == (object)id1_CustMod)
				{
					Read1_CustMod(o, false, true);
					return;
				}
				throw CreateUnknownNodeException();
			}
			else
			{
				UnknownNode(null);
			}
		}

		// handle the root element of the document - CustomizationModification
		// this function reads the rootelement's attributes as well as incoming ModificationItems
        private void Read1_CustMod(CustomizationModification o, bool isNullable, bool checkType)
		{
			if (isNullable && ReadNull()) return;
			if (checkType)
            {
                System.Xml.XmlQualifiedName t = GetXsiType();
				if (t == null || (object)t.Name == (object)id1_CustMod)
                {
                    // do nothing
                    NullStatement();
                }
				else
                {
					throw CreateUnknownTypeException(t);
                }
			}

            // make room for 2 attributes
			bool[] paramsRead = new bool[2];

			// loop thru our element (CustomizationModification)'s attributes and store values in our CustMod obj
            // i dont think an xml writer will ever write any attributes in a different order
            // even though the standard says they can be in any order.
			while (Reader.MoveToNextAttribute()) 
			{
				if (!paramsRead[0] && Reader.LocalName == "MenuGroupName")
				{
					o.MenuGroupName = Reader.Value;
					paramsRead[0] = true;
				}
				else if (!paramsRead[1] && Reader.LocalName == "MenuGroupDisplayName")
				{
					o.MenuGroupDisplayName = Reader.Value;
					paramsRead[1] = true;
				}
                else if (!IsXmlnsAttribute(Reader.Name))
					UnknownNode(o);
			}
			Reader.MoveToElement();

			// An empty root such as <CustModification/> (as written for a null object) holds no
			// items, so the reader skips it and returns.
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();

			while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) 
			{
				if (Reader.NodeType == System.Xml.XmlNodeType.Element && (object)Reader.LocalName == (object)id2_Modification)
				{
					Read2_Item(o,false, true);
				}
				else
				{
					UnknownNode(o);
				}
				Reader.MoveToContent();
			}
			ReadEndElement();
		}

        
		// this function reads the incoming xml and stores values in our temp
		// ModificationItem object tmpItem
		// once fully read, we determine what action this item carries with it 
		// (remove/modify/add) and add it to the proper collection in our customizationmodification
        // object o
        private void Read2_Item(CustomizationModification o, bool isNullable, bool checkType)
        {

			if (isNullable && ReadNull()) return;
			if (checkType)
            {
                System.Xml.XmlQualifiedName t = GetXsiType();
				if (t == null || (object)t.Name == (object)id2_Modification)
                {
                    // do nothing
                    NullStatement();
                }
				else
                {
					throw CreateUnknownTypeException(t);
                }
			}

            // allocate ModificationItem object to hold read values
            ModificationItem tmpItem = new ModificationItem();
			// Flags for Action, Item, Container and InsertAfter in that order; a second copy of
			// any of these is passed to UnknownNode.
			bool[] paramsRead = new bool[4];
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();

            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {

                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // read ACTION tag elements
                    if (!paramsRead[0] && (object)Reader.LocalName == (object)id4_Action)
                    {
                        tmpItem.ModAction = Read_Action(false, true);
                        paramsRead[0] = true;
                    }
                    // read ITEM tag elements
                    else if (!paramsRead[1] && (object)Reader.LocalName == (object)id3_Item)
					{
						// ReadString leaves the reader on the end tag, so ReadEndElement is needed
						// to move past it.
						tmpItem.ElementID = Reader.ReadString();
                        paramsRead[1] = true;
						Reader.ReadEndElement();
					}
                    // read CONTAINER tag elements
					else if (!paramsRead[2] && (object)Reader.LocalName == (object)id6_Container)
					{
						tmpItem.ContainerID = Reader.ReadString();
                        paramsRead[2] = true;
						Reader.ReadEndElement();
					}
                    // read INSERTAFTER tag elements
                    else if (!paramsRead[3] && (object)Reader.LocalName == (object)id5_InsertAfter)
					{
						tmpItem.InsertAfter = Reader.ReadString();
                        paramsRead[3] = true;
						Reader.ReadEndElement();
					}
					else
                    {
						UnknownNode(tmpItem); //fires an error message
                    }
                }
                else
                {
                    UnknownNode(tmpItem); //fires an error message
                }
                Reader.MoveToContent();
            }
            ReadEndElement();

            // determine if this element was an ADD REMOVE or MODIFY element and add it to the proper place
            switch(tmpItem.ModAction)
            {
                case MODIFICATIONACTION.Remove:
			        // The reader adds through the collection while IsParsing is true, so loading
			        // raises no Modified event.
			        o.Removes.Add(tmpItem); //add this object to the remove list
                    break;
                case MODIFICATIONACTION.Add:
			        o.Adds.Add(tmpItem); //add this object to the add list;
                    break;
                case MODIFICATIONACTION.Modify:
			        o.Modifications.Add(tmpItem); //add this object to the modify list
                    break;
                default:
                    break;
            }
        }

        private MODIFICATIONACTION Read_Action(bool isNullable, bool checkType)
        {
			MODIFICATIONACTION retVal = MODIFICATIONACTION.Unknown;
			if (isNullable && ReadNull()) return retVal ;
			if (checkType)
            {
                System.Xml.XmlQualifiedName t = GetXsiType();
				if (t == null || (object)t.Name == (object)id4_Action)
                {
                    // do nothing
                    NullStatement();
                }
				else
                {
					throw CreateUnknownTypeException(t);
                }
			}
			// Only index 1 is used; the text of the first node sets the action.
			bool[] paramsRead = new bool[2];

			Reader.MoveToElement();
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return retVal;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();

			while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) 
			{
				if (Reader.NodeType == System.Xml.XmlNodeType.Text) 
				{
					if (!paramsRead[1]) 
					{
						// Enum.Parse is case-sensitive here and throws on unknown text; Open's
						// general catch turns that into a false result.
						retVal = (MODIFICATIONACTION)System.Enum.Parse(typeof(MODIFICATIONACTION), Reader.Value);
                        paramsRead[1] = true;
						Reader.Read();
					}
                    else
						UnknownNode(retVal);
				}
                else 
					UnknownNode(retVal);
				Reader.MoveToContent();
			}
			ReadEndElement();
			return retVal;
        }

        protected override void InitIDs()
		{
            // The local-name comparisons above depend on every name being registered here first.
            id1_CustMod = Reader.NameTable.Add("CustModification");

			id2_Modification = Reader.NameTable.Add("Modification");
			id3_Item = Reader.NameTable.Add("Item");
			id4_Action = Reader.NameTable.Add("Action");
			id5_InsertAfter = Reader.NameTable.Add("InsertAfter");
			id6_Container = Reader.NameTable.Add("Container");
		}

        #endregion

    }// end XmlSerializationReader2 class
}// end namespace
