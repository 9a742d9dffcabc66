using System;
using System.Text;
#region XmlIgnore Namespace
using System.Xml.Serialization;
#endregion

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// COMPATIBILITY NOTE: <see cref="ObjectPropertyCategory"/> 
    /// implements <see cref="state"/> which is a property
    /// that exists on legacy editor class AcQuickPropertyCategory.
    /// </summary>
    public class ObjectPropertyCategory : ObjectPropertyBase
    {
        /// <summary>
        /// Child categories and properties of this category; the state getter and setter work only
        /// through this list.
        /// </summary>
        private PropertyCollection _propertyList;
        private int _catid;

        #region XmlIgnore Properties
        [XmlIgnore()]
        public PropertyCollection PropertyList
        {
            get { return _propertyList; }
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Parameterless form leaves the category without a parent and with category id 0; the
        /// parent link comes later through PostProcess.
        /// </summary>
        internal ObjectPropertyCategory()
        {
            _propertyList = new PropertyCollection(this);
        }

        /// <summary>
        /// Constructor to add a new Category to an object type
        /// as the first element in the PropertyCollection. When
        /// valid property references, they will be added to "this"
        /// object.
        /// </summary>
        public ObjectPropertyCategory(ObjectType parent, string name, int catId)
            : base(parent, name)
        {
            // The list must exist before the parent's Add runs, since adding hands out this object
            // while construction is still under way.
            _propertyList = new PropertyCollection(this);
            _catid = catId;
            // Add this to our parent's list
            parent.PropCollection.Add(this);
        }

        /// <summary>
        /// Constructor to add a new Category to a category
        /// as the first element in the PropertyCollection. When
        /// valid property references, they will be added to "this"
        /// object.
        /// </summary>
        public ObjectPropertyCategory(ObjectPropertyCategory parent, string name, int catId)
            : base(parent, name)
        {
            _propertyList = new PropertyCollection(this);
            _catid = catId;

            // Add this to our parent's list
            parent.PropertyList.Add(this);
        }

        /// <summary>
        /// Provides deep copy construction with parent assignment.
        /// </summary>
        /// <param name="source">source element from which to copy data.</param>
        /// <param name="parent">parent to which this element will belong.</param>
        /// <param name="index">location in this collection.</param>
        public ObjectPropertyCategory(ObjectPropertyCategory source,
            ObjectType parent, 
            int index)
            : base(source, parent, index)
        {
            _propertyList = new PropertyCollection(this);
            // Only the id and an empty child list are set here; children of the source are not
            // copied by this constructor.
            _catid = source.categoryId;
        }

        /// <summary>
        /// Provides deep copy construction with parent assignment.
        /// </summary>
        /// <param name="source">source element from which to copy data.</param>
        /// <param name="parent">parent to which this element will belong.</param>
        /// <param name="index">location in this collection.</param>
        public ObjectPropertyCategory(ObjectPropertyCategory source,
            ObjectPropertyCategory parent,
            int index)
            : base(source, parent, index)
        {
            _propertyList = new PropertyCollection(this);
            _catid = source.categoryId;
        }
        #endregion

        #region State
        public void setSubItemState(int newVal)
        {
            // An empty category has no children to push the value to, so setting its state changes
            // nothing underneath.
            if (_propertyList.Count <= 0)
                return;

            // Each child's state setter runs, so a nested category passes the value on down to its
            // own children in turn.
            foreach (ObjectPropertyBase oInn in _propertyList)
                oInn.state = newVal;
        }

        // COMPATIBILITY NOTE:
        // This property must exist in order to support
        // AcQuickPropertyCategory::state
        /// <summary>
        /// A representation of the state of the current command.  Can return
        /// the 1 (active), 0 (inactive) or 2 (indeterminate). Setting the value indicates 
        /// whether the ObjectPropertyCategory item is active.
        /// </summary>
        public override int state
        {
            get
            {
                // With no children the category reports 0 (inactive), not 2.
                int iState = 0;

                if (this.PropertyList != null)
                {
                    for (int idx = 0; idx < this.PropertyList.Count; idx++)
                    {
                        ObjectPropertyBase cmd = this.PropertyList[idx];
                        // The first child's state is the reference value; any later child that
                        // differs makes the whole category indeterminate. For example, children 1,
                        // 1, 0 give 2, and children 1, 1, 1 give 1.
                        if (idx == 0)
                        {
                            iState = cmd.state;
                        }
                        else
                        {
                            if (iState != cmd.state)
                            {
                                return 2;
                            }
                        }
                    }
                }

                return iState;
            }

            // COMPATIBILITY NOTE:
            // This property must exist in order to support
            // AcQuickPropertyCategory::state
            set
            {
                // Only 0 or 1 may be set; 2 (indeterminate) can be read but never assigned.
                if ((value < 0) || (value > 1))
                {
                    string errMsg = String.Format(LocalAPIResources.GetString("ERROR_property_state_out_of_range"));
                    throw new ArgumentOutOfRangeException(errMsg);
                }
                setSubItemState(value);

                // The tooltips are derived from state, so they are raised together with it to keep
                // bound checkbox text in step.
                OnPropertyChanged("state");
                OnPropertyChanged("CategoryCheckBoxToolTip1");
                OnPropertyChanged("CategoryCheckBoxToolTip2");
            }
        }

        /// <summary>
        /// Re-raises the same three notifications after children change on their own, so a bound
        /// checkbox re-reads the computed state.
        /// </summary>
        public void checkState()
        {
            OnPropertyChanged("state");
            OnPropertyChanged("CategoryCheckBoxToolTip1");
            OnPropertyChanged("CategoryCheckBoxToolTip2");
        }

        #endregion

        #region Category ID

        /// <summary>
        /// The id is not serialized and is filled in only by the constructors or by this setter.
        /// </summary>
        [XmlIgnore()]
        public int categoryId
        {
            get { return _catid; }
            set 
            {
                _catid = value;
            }

        }

        #endregion

        #region ToolTips

        [XmlIgnore()]
        public string CategoryCheckBoxToolTip1
        {
            get { 
                ObjectType ot = null;
                ot = this.objectType;
                // IsTooltip selects the RT_ resource set and otherwise the QP_ set; objectType
                // must be set, or this dereference fails.
                if (!ot.IsTooltip)
                {
                    // state is computed again on each comparison, which walks the child list up to
                    // three times.
                    if (state == 2)
                        return LocalAPIResources.GetString("QP_CategoryCheckBoxIndet") + "\n";
                    else if (state == 1)
                        return LocalAPIResources.GetString("QP_CategoryCheckBoxOn") + "\n";
                    else
                        return LocalAPIResources.GetString("QP_CategoryCheckBoxOff") + "\n";
                }
                else
                {
                    if (state == 2)
                        return LocalAPIResources.GetString("RT_CategoryCheckBoxIndet") + "\n";
                    else if (state == 1)
                        return LocalAPIResources.GetString("RT_CategoryCheckBoxOn") + "\n";
                    else
                        return LocalAPIResources.GetString("RT_CategoryCheckBoxOff") + "\n";
                }
            }
        }

        [XmlIgnore()]
        public string CategoryCheckBoxToolTip2
        {
            get {
                ObjectType ot = null;
                ot = objectType;
                if (!ot.IsTooltip)
                {
                    if (state == 2)
                        return LocalAPIResources.GetString("QP_CategoryCheckBoxIndetMsg");
                    else if (state == 1)
                        return LocalAPIResources.GetString("QP_CategoryCheckBoxWillMsg");
                    else
                        return LocalAPIResources.GetString("QP_CategoryCheckBoxWillNotMsg");
                }
                else
                {
                    if (state == 2)
                        return LocalAPIResources.GetString("RT_CategoryCheckBoxIndetMsg");
                    else if (state == 1)
                        return LocalAPIResources.GetString("RT_CategoryCheckBoxWillMsg");
                    else
                        return LocalAPIResources.GetString("RT_CategoryCheckBoxWillNotMsg");
                }
            }
        }

        #endregion
        // PostProcess the incoming parm
        internal override void PostProcess( ElementBase mr)
        {
            // The parent may be either an object type or another category; any other kind skips
            // the base step, but the children are still processed.
            ObjectType tempOT = mr as ObjectType;
            ObjectPropertyCategory tempOPC = mr as ObjectPropertyCategory;

            if (tempOT != null)
            {
                base.PostProcess(tempOT);
            }
            else if (tempOPC != null)
            {
                base.PostProcess(tempOPC);
            }

            // Children are processed after this category, so each one sees a parent that is
            // already set up.
            foreach (ObjectPropertyBase o in PropertyList)
                o.PostProcess(this);
        }
    }
}
