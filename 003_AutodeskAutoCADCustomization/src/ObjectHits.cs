using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// This class is an abstract wrapper to contain the property hits
    /// and the exact object they correspond to. It hides the 
    /// interface to the different underlying objects.
    /// (Each ObjectHits object corresponds to one object in the UI tree.)
    /// ObjectHits objects are either null or an array object:
    /// array[0] is a refrence to an object in the UI tree (a TreeView node or a command) or a dummy object
    /// array[1] is an arraylist of MenuMacro, txt pairs (that come from the Find methods in Collections)
    /// that correspond to properites that match the query.
    /// Different cases:
    /// (1) if a menu-based object matches the query, for example, "By CommandName,"
    /// array[0] points to a CUITreeNode node in the UI tree, and the tag in that node
    /// is a MenuMacro object. (For a menu command, the CUITreeNode is a command,
    /// for a toolbar, it's a toolbar, and so on.)
    /// The second item is an arraylist with pairs of the form (MenuMacro, text),
    /// both of which can be obtaine via properties in this class.
    /// (2) If a command matches, for example, the query "By Help URL",
    /// arry[0] points to an object of type CommandListEntry, and
    /// the arraylist in array[1] has no entries.
    /// (3) If an arbitrary property matches, for example "By Non-Zero WCS",
    /// array[0] points to an object of type PropertyListEntry, and the corresponding
    /// arraylist again has the only propert pair in it.
    /// (4) If a property of a pseudo-tooltip matches, for example, "By Name", then
    /// array[0] is a CommandListEntry with a uid starting with ~, the arraylist
    /// contains a reference to the CommandListEntry for the menucontext, it will be
    /// in tehe OtherReferences of the CommandListEntry and will also start with a ~ (for EPPS windows)
    /// </summary>
    public class ObjectHits
    {
        /// <summary>
        /// m_propertyHits holds alternating items: even indices hold a matched property and odd
        /// indices hold the ArrayList of its hits. A null list marks a dummy hit.
        /// </summary>
        object m_obj;
        ArrayList m_propertyHits;
        /// <param name="obj">If it's an action macro, CUITreeNode, otherwise CommandListEntry or PropertyListEntry</param>
        /// <param name="propertyHits">May be null, otherwise a pair of references into the collection
        /// of MenuMacros (which can be named in many ways, so there is no simple test here)
        /// and a string that shows what property is matched.</param>
        public ObjectHits(object obj, ArrayList propertyHits)
        {
            m_obj = obj;
            m_propertyHits = propertyHits;
        }

        /// <summary>
        /// Summarizes the m_obj and the m_propertyHits info in a manner that can be displayed.
        /// </summary>
        public PropertyBag PropertyBag
        {
            get
            {
                PropertyBag propertyBag = null;
                // A dummy hit has no bag, so null is returned.
                if (!this.IsDummyCommandHit)
                {
                    if (this.isTreeNode)
                    {
                        CUITreeNode node = this.TreeNode;
                        // The tree node's Tag must be a CustomizationElement for the bag to be
                        // filled.
                        CustomizationElement ce = node.Tag as CustomizationElement;
                        propertyBag = new PropertyBagWithObjects(node.CUIFile);
                        ce.FillPropertyBag(propertyBag);
                    }
                    else
                    {
                        CommandListEntry entry = this.CommandListEntry;
                        // Otherwise the hit is resolved through the entry's Uid to its MenuMacro
                        // in that entry's CUI, so m_obj must be a CommandListEntry here.
                        string uid = entry.Uid;
                        CustomizationSection cui = entry.Cui;
                        MenuMacro mm = cui.getMenuMacro(uid);

                        propertyBag = new PropertyBagWithObjects(cui);
                        ((CustomizationElement)mm).FillPropertyBag(propertyBag);
                    }
                }
                return propertyBag;
            }
        }
        /// <summary>
        /// The MenuMacro references that matched the query.
        /// A null return means these is no MenuMacro for this object (which is very unusual).
        /// </summary>
        public MenuMacro Reference
        {
            get
            {
                // Only hit objects that implement IReference carry a macro; anything else yields
                // null.
                if (!(m_obj is IReference)) return null;
                return ((IReference)m_obj).MenuMacroReference;
            }
        }
        /// <summary>
        /// Indicates whether the hit object is a node in the tree,
        /// not applicable for dummy hits in Command List and Advanced Search.
        /// </summary>
        public bool isTreeNode
        {
            get
            {
                return m_obj is TreeNode;
            }
        }

        /// <summary>
        /// Returns the object if it is a TreeNode (not applicable for dummy hits in
        /// Command List and Advanced Search)
        /// </summary>
        public CUITreeNode TreeNode
        {
            get
            {
                return m_obj as CUITreeNode;
            }
        }
        /// <summary>
        /// Returns the object if it is a CommandListEntry (applicable only to the case
        /// where it queries a command (such as Help URL)).
        /// For Advanced Search, it will store a dummy string.
        /// </summary>
        public CommandListEntry CommandListEntry
        {
            get
            {
                return m_obj as CommandListEntry;
            }
        }
        /// <summary>
        /// Returns the collection of PropertySpec and ArrayList pairs of the matched property
        /// </summary>
        public ArrayList PropertyHits
        {
            get
            {
                return m_propertyHits;
            }
        }

        /// <summary>
        /// Can be used instead of a query for Help URL to make customize workflow easy.
        /// </summary>
        public bool IsDummyCommandHit
        {
            // A null hit list, not the type of m_obj, is what makes a hit a dummy. An empty list
            // is still a real hit with zero specs.
            get { return null == m_propertyHits; }
        }
        /// <summary>
        /// The number of hit PropertySpec's objects (not ArrayLists)
        /// </summary>
        public int nPropertySpecs
        {
            get
            {
                // Pairs are counted, so 6 items give 3. Integer division drops an odd trailing
                // item, so 5 items give 2.
                int n = IsDummyCommandHit ? 0 : m_propertyHits.Count;
                return n/2;// 2 bc PropertySpec and ArrayList occur in pairs
            }
        }
        /// <summary>
        /// Total number of hits, as defined by as sume the sum of lengths of all the ArrayLists
        /// i.e., assume each ArrayList has only hits (and not the entire list of objects).
        /// </summary>
        public int nHits
        {
            get
            {
                // A dummy hit counts as one hit even though it has no property list.
                if (this.IsDummyCommandHit) return 1;
                int sum = 0;
                int nn = nPropertySpecs;
                for (int i = 0; i < nn; i++)
                {
                    // Odd indices hold the hit lists; for example, [spec, [a, b], spec, [c]] gives
                    // 2 + 1 = 3. Each of these items must be an ArrayList.
                    ArrayList a = m_propertyHits[2*i+1] as ArrayList;
                    sum += a.Count;
                }
                return sum;
            }
        }
    }
}
