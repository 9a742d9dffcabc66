/*
 * Holds one modification file's lists of items to add, remove and modify, plus its menu group
 * attributes, and loads and stores them through CUIXParser. Open creates a missing file by saving
 * first, then parses it. While the parser fills the lists, IsParsing is true, so the collections
 * do not report insertions. Outside parsing, collection insertions and replacements call
 * MakeDirty, which sets the dirty flag and raises Modified, and a successful Save clears the flag.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    internal class CustomizationModification
    {
        #region Members

        /// <summary>
        /// Assigned only through Parent, whose setter ignores null, so once set it never becomes
        /// null again.
        /// </summary>
        private CustomizationSection _parent;
        private string _filename;
        private ModificationCollection m_removes;
        private ModificationCollection m_adds;
        private ModificationCollection m_mods;

        #endregion

        #region PublicProps
            public string MenuGroupName { get; set; }
            public string MenuGroupDisplayName { get; set; }
        #endregion

        #region Constructors

        /// <summary>
        /// Builds an empty set with no file name, and CUIXFileName must be given directly or
        /// through SaveAs before Save can write.
        /// </summary>
        internal CustomizationModification(CustomizationSection parent)
        {
            Parent = parent;
            m_removes = new ModificationCollection(this);
            m_adds = new ModificationCollection(this);
            m_mods = new ModificationCollection(this);
        }

        /// <summary>
        /// The lists are created before Open because parsing adds each read item into them. A
        /// FileOpenException from Open leaves this constructor, while Open's false result for other
        /// read errors is ignored.
        /// </summary>
        internal CustomizationModification(string filename, CustomizationSection parent)
        {
            // set the parent
            Parent = parent;

            // initialize the modification collections
            m_removes = new ModificationCollection(this);
            m_adds = new ModificationCollection(this);
            m_mods = new ModificationCollection(this);

            // set the filename
            _filename = filename;

            // open up and parse the modification file
            Open(filename); 
        }
        #endregion

        #region Properties

        /// <summary>
        /// The setter ignores null and the current value, so a parent can be replaced but never
        /// cleared.
        /// </summary>
        private CustomizationSection Parent
        { 
            get { return _parent; } 
            set { 
                if (_parent != value)
                {
                    if (value != null)
                        _parent = value;
                }
            }
        }

        public string CUIXFileName
        {
            get { return _filename; }
            internal set { _filename = value; }
        }
        #endregion

        #region CUIX Parser Stuff
        internal bool Open(string filename)
        {
            _filename = filename;

            // A missing file is first written by Save from the current state, which for a fresh
            // object is a root element with no Modification children, so the read below finds a
            // file.
            if (!System.IO.File.Exists(filename))
            {
                Save();
            }

            // Stream this file and parse it
            System.IO.FileStream iStream = null;

            try
            {
                // get a stream
                iStream = new System.IO.FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);

                CUIXParser parser = new CUIXParser(this);

                // Deserialize keeps IsParsing true for the whole read and fills this object's
                // lists in place. Existing items are not cleared first, and Add skips any item
                // equal by ElementID to one already held.
                parser.Deserialize(iStream);

                // close the stream
                iStream.Close();
            }
            catch (System.IO.IOException ioe)
            {
                // I/O and access errors are rethrown as FileOpenException wrapping the original
                // exception, after the stream is closed.
                String msg = "MSG_FileReadError";
                msg = String.Format(msg, System.IO.Path.GetFileName(CUIXFileName));
                if (iStream != null) iStream.Close();
                throw new Autodesk.AutoCAD.Customization.FileOpenException(msg, ioe);
            }
            catch (System.UnauthorizedAccessException uae)
            {
                String msg = "MSG_FileAccessError";
                msg = String.Format(msg, System.IO.Path.GetFileName(CUIXFileName));
                if (iStream != null) iStream.Close();
                throw new Autodesk.AutoCAD.Customization.FileOpenException(msg, uae);
            }
            catch (System.Exception)
            {
                // Any other failure, such as malformed XML or an unknown Action text, closes the
                // stream and reports false instead of throwing.
                if (iStream != null) iStream.Close();
                return false;
            }
            return true;
        }

        //current pending changes to this file
        //write that info out to the FILE
        internal bool Save()
        {
            // Save either returns true or throws. Each caught failure is rethrown as
            // FileSaveException and other exceptions pass through, so ret never comes back false.
            bool ret = false;
            System.IO.FileStream oStream = null;

            // FileMode.Create makes a new file or truncates an existing one, and the dirty flag is
            // cleared only after Serialize and Close both succeed.
            try
            {
                //open filestream and pass to serializer
                oStream = new System.IO.FileStream(CUIXFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Read);
                System.Xml.Serialization.XmlSerializer parser = new CUIXParser(this);

                parser.Serialize(oStream, this);

                oStream.Close();

                // a successful save means our file is clean
                makeClean();
                ret = true;
            }
            catch (System.IO.IOException ioe)
            {
                String msg = "MSG_UnableToSaveFileIOError";
                msg = String.Format(msg, System.IO.Path.GetFileName(CUIXFileName));
                throw new Autodesk.AutoCAD.Customization.FileSaveException(msg, ioe);
            }
            catch (System.UnauthorizedAccessException uae)
            {
                // For an access failure, whether the file already exists picks the message:
                // write-protected when it exists, directory access when it does not.
                String msg = String.Empty;
                try
                {
                    // try to figure out why
                    if (System.IO.File.Exists(CUIXFileName))
                    {
                        msg = "MSG_UnableToSaveFileWriteProtected";
                        msg = String.Format(msg, System.IO.Path.GetFileName(CUIXFileName));
                    }
                    else
                    {
                        msg = "MSG_UnableToCreateFileDirAccess";
                        msg = String.Format(msg, CUIXFileName);
                    }
                }
                finally
                {
                    // Throwing from finally means a FileSaveException results even if building the
                    // message fails.
                    throw new Autodesk.AutoCAD.Customization.FileSaveException(msg, uae);
                }

            }
            finally
            {
                if (oStream != null) oStream.Close();
            }
            return ret;
        }

        internal bool SaveAs(string filename)
        {
            // The new name is kept even when the save that follows throws.
            CUIXFileName = filename;
            return Save();
        }
        #endregion

        #region APIs
        // adds the passed item to the correct modification collection
        // duplicates are based upon ElementID's
        // returns true if the item was added else returns false
        internal bool AddItem(ModificationItem mi)
        {
            ModificationCollection tempMC = null;
            // Unknown and any other action have no list and are refused with false.
            switch (mi.ModAction)
            {
                case MODIFICATIONACTION.Remove:
                    tempMC = Removes;
                    break;
                case MODIFICATIONACTION.Add:
                    tempMC = Adds;
                    break;
                case MODIFICATIONACTION.Modify:
                    tempMC = Modifications;
                    break;
                default:
                    return false;
            } // switch

            // Duplicates are found by ModificationItem.Equals, which compares ElementID exactly.
            // Adding an Add item "ID_A" when Adds holds "ID_A" returns false, while "id_a" is
            // added.
            if (!tempMC.Contains(mi))
                tempMC.Add(mi);
            else
                return false;
            return true;
        }

        // deletes an item from the correct modification collection
        // returns true if the item was deleted else returns false
        internal bool DeleteItem(string ElementID)
        {
            return DeleteItem(MODIFICATIONACTION.Remove, ElementID);
        }

        internal bool DeleteItem(MODIFICATIONACTION action, string ElementID)
        {
            ModificationCollection tempMC = null;
            switch (action)
            {
                case MODIFICATIONACTION.Remove:
                    tempMC = Removes;
                    break;
                case MODIFICATIONACTION.Add:
                    tempMC = Adds;
                    break;
                case MODIFICATIONACTION.Modify:
                    tempMC = Modifications;
                    break;
                default:
                    return false;
            } // switch

            // IndexOf(string) gives the first match or -1, and removing it runs the collection's
            // removal notification.
            int idx = tempMC.IndexOf(ElementID);

            if (idx >= 0)
                tempMC.RemoveAt(idx);
            else
                return false;
            return true;
        }

        #region Modified Handler
        private EventHandler modifiedHandlers;
        internal event EventHandler Modified
        {
            // Synchronized accessors lock on this instance, so concurrent subscribe and
            // unsubscribe calls do not drop handlers.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            add
            {
                modifiedHandlers = (EventHandler)System.Delegate.Combine(modifiedHandlers, value);
            }
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]

            remove
            {
                modifiedHandlers = (EventHandler)System.Delegate.Remove(modifiedHandlers, value);
            }

        }

        // fire all events for all modifications this CUIX has seen
        internal void FireModifiedEvent()
        {
            if (modifiedHandlers != null)
            {
                modifiedHandlers(this, EventArgs.Empty);
            }
        }
        #endregion

        #region public properties
        public ModificationCollection Removes { get { return m_removes; } }
        public ModificationCollection Adds { get { return m_adds; } }
        public ModificationCollection Modifications { get { return m_mods; } }

        /// <summary>
        /// CUIXParser sets this around each deserialize and resets it in a finally, so it is
        /// cleared even when parsing throws.
        /// </summary>
        private Boolean isParsing = false;
        internal Boolean IsParsing
        {
            get { return isParsing; }
            set { isParsing = value; }
        }

        private Boolean isDirty = false;
        /// <summary>
        /// Raises Modified on every call, even when the object is already dirty.
        /// </summary>
        internal void MakeDirty()
        {
            isDirty = true;
            FireModifiedEvent();
        }
        internal void makeClean()
        {
            isDirty = false;
        }
        internal Boolean isModified
        {
            get { return isDirty; }
        }
        #endregion
        #endregion
    } //class CustomizationModification
} //namespace
