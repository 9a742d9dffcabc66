/*
 * Static helpers for the workflow designer. They convert between device pixels and 96-per-inch
 * device-independent units using a cached screen DPI. They classify and count activities in a
 * workflow tree, build toolbox items, display names and categories from type attributes, and list
 * unfilled required parameters. The DPI value is read once through GetDC, GetDeviceCaps and
 * ReleaseDC, then reused by both conversion methods. The RaiseComponentChanged overloads funnel
 * from a map sequence or a service provider down to one IComponentChangeService notification.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Workflow.ComponentModel;
using System.Reflection;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows;
using System.Windows.Interop;
using System.Runtime.InteropServices;
using Autodesk.Windows;
using Autodesk.Gis.Map.Workflow.Resource;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class ActivityHelper
    {
        #region Fields
        /// <summary>
        /// Zero means the value has not been read yet; the DPI getter fills it on first use and
        /// does not query the device again.
        /// </summary>
        private static int _dpi = 0;
        /// <summary>
        /// Localized name fragments that IsSystemActivity compares case-insensitively; the static
        /// constructor fills the list once.
        /// </summary>
        private static List<string> systemActivities;
        #endregion

        #region Properties
        public static int DPI
        {
            get
            {
                // Queries the whole-screen device context, obtained with a null window handle, and
                // releases it right after the single query.
                if (_dpi == 0)
                {
                    HandleRef hRef = new HandleRef(null, IntPtr.Zero);
                    HandleRef hDC = new HandleRef(null, GetDC(hRef));
                    _dpi = GetDeviceCaps(hDC, 88);
                    ReleaseDC(hRef, hDC);
                }
                return _dpi;
            }
        }
        #endregion

        #region Constructor
        static ActivityHelper()
        {
            // The fragments come from the localized resources, so what counts as a system activity
            // follows the resource set in use.
            systemActivities = new List<string>();
            systemActivities.Add(LocalizedStrings.GetString("ActivityHelperIfElse"));
            systemActivities.Add(LocalizedStrings.GetString("ActivityHelperDelay"));
            systemActivities.Add(LocalizedStrings.GetString("ActivityHelperSequence"));
            systemActivities.Add(LocalizedStrings.GetString("ActivityHelperReplicator"));
            systemActivities.Add(LocalizedStrings.GetString("ActivityHelperParallel"));
            systemActivities.Add(LocalizedStrings.GetString("ActivityHelperWhile"));
        }
        #endregion

        #region Public Methods
        public static double ConvertPixelsToDIPixels(int pixels)
        {
            // Scales to 96 units per inch; at 144 DPI, 30 pixels become 30 * 96 / 144 = 20.0.
            return pixels * 96.0 / ActivityHelper.DPI;
        }

        public static int ConvertDIPixelsToPixels(double pixels)
        {
            // The cast applies after scaling, so the fraction is dropped last; at 144 DPI,
            // 20.9 gives 20.9 * 144 / 96 = 31.35, truncated to 31.
            return (int)(pixels * ActivityHelper.DPI / 96);
        }
        /// <summary>
        /// Returns true when the upper-cased name contains any stored fragment. The counting code
        /// passes a full type name from GetType().ToString(), so a match in the namespace part also
        /// counts.
        /// </summary>
        public static bool IsSystemActivity(string name)
        {
            foreach (string item in systemActivities)
            {
                if (name.ToUpper().Contains(item.ToUpper()))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Counts the given activity and those below it. Every leaf counts once, and a composite
        /// counts once unless it is a system activity or a SequentialWorkflowActivity. For example,
        /// a sequential workflow holding two leaf activities yields 2. A null activity yields 0.
        /// </summary>
        public static int CountOfMapActivities(Activity activity)
        {
            int count = 0;
            _CountOfMapActivitiesImpl(activity, ref count);
            return count;
        }

        /// <summary>
        /// Builds a toolbox entry from the first ToolboxItemAttribute found, inherited ones
        /// included. If the attribute names a type with a constructor taking a Type, that type is
        /// created for the activity, and a locked result is turned into null. If the named type has
        /// no such constructor, null is returned. With no attribute or no item type, a plain
        /// ToolboxItem is created.
        /// </summary>
        public static ToolboxItem CreateItemForActivityType(Type activityType)
        {
            ToolboxItem item = null;
            ToolboxItemAttribute toolboxItemAttribute = null;
            foreach (Attribute customAttribute in activityType.GetCustomAttributes(typeof(ToolboxItemAttribute), true))
            {
                if (customAttribute is ToolboxItemAttribute)
                {
                    toolboxItemAttribute = (ToolboxItemAttribute)customAttribute;
                    break;
                }
            }
            if (toolboxItemAttribute != null && toolboxItemAttribute.ToolboxItemType != null)
            {
                ConstructorInfo toolboxItemConstructor = toolboxItemAttribute.ToolboxItemType.GetConstructor(new Type[] { typeof(Type) });
                if (toolboxItemConstructor != null)
                {
                    item = toolboxItemConstructor.Invoke(new object[] { activityType }) as ToolboxItem;
                    if (item.Locked)
                    {
                        return null;
                    }
                }
            }
            else
            {
                item = new ToolboxItem(activityType);
            }
            return item;
        }

        /// <summary>
        /// Only an attribute declared directly on the type is read, since inherit is false; types
        /// without it count as not abstract.
        /// </summary>
        public static bool IsActivityAbstract(Type activityType)
        {
            object[] attr = activityType.GetCustomAttributes(typeof(VisibleActivityAttribute), false);
            if (attr.Length > 0)
            {
                return (attr[0] as VisibleActivityAttribute).IsAbstract;
            }
            return false;
        }

        /// <summary>
        /// The first DisplayNameAttribute found, inherited ones included, wins; without one, the
        /// type's short name is used.
        /// </summary>
        public static string GetDisplayName(Type activityType)
        {
            string displayName = activityType.Name;
            MemberInfo typeInfo = activityType;
            object[] objs = typeInfo.GetCustomAttributes(typeof(DisplayNameAttribute), true);
            if (objs.Length > 0)
            {
                DisplayNameAttribute att = (DisplayNameAttribute)objs[0];
                if (att != null)
                {
                    displayName = att.DisplayName;
                }
            }
            return displayName;
        }

        /// <summary>
        /// When a ToolboxCategoryAttribute is present, its Category type is returned through the
        /// out parameter and created with its parameterless constructor, and the cast requires it
        /// to be a MapToolboxCategory. Otherwise the out parameter is null, and a category is built
        /// from the assembly's full name, the type name and an empty string.
        /// </summary>
        public static MapToolboxCategory GetCategory(Type activityType, out Type toolboxCategoryType)
        {
            MemberInfo typeInfo = activityType;
            object[] objs = typeInfo.GetCustomAttributes(typeof(ToolboxCategoryAttribute), true);
            if (objs.Length > 0)
            {
                ToolboxCategoryAttribute att = (ToolboxCategoryAttribute)objs[0];
                if (att != null)
                {
                    toolboxCategoryType = att.Category;
                    return (MapToolboxCategory)Activator.CreateInstance(att.Category);
                }
            }
            toolboxCategoryType = null;
            MapToolboxCategory category = new MapToolboxCategory(activityType.Assembly.FullName, activityType.Name, string.Empty);
            return category;
        }

        /// <summary>
        /// Walks Parent links until one is null; an activity with no parent is its own root.
        /// </summary>
        public static Activity GetRootActivity(Activity activity)
        {
            Activity temp = activity;
            while (temp.Parent != null)
            {
                temp = temp.Parent;
            }
            return temp;
        }

        /// <summary>
        /// Only EnabledActivities are visited, so disabled children and everything under them are
        /// left out of the count.
        /// </summary>
        private static void _CountOfMapActivitiesImpl(Activity activity, ref int count)
        {
            if (activity == null)
                return;

            CompositeActivity ca = activity as CompositeActivity;
            if (ca != null)
            {
                if (!ActivityHelper.IsSystemActivity(activity.GetType().ToString()) && !(activity is System.Workflow.Activities.SequentialWorkflowActivity))
                {
                    count++;
                }

                foreach (Activity activityItem in ca.EnabledActivities)
                {
                    _CountOfMapActivitiesImpl(activityItem, ref count);
                }
            }
            else
            {
                count++;
            }
        }

        /// <summary>
        /// Linear search by exact, case-sensitive name; returns the first match, or null when none
        /// matches.
        /// </summary>
        public static PropertyInfo GetPropertyInfo(PropertyInfo[] propInfo, string name)
        {
            foreach (PropertyInfo item in propInfo)
            {
                if (item.Name == name)
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Maps each required-parameter group's message to the properties in that group found
        /// empty. The result is non-empty only when there is at least one group and each group has
        /// an empty property. As soon as one group is fully filled, everything collected is cleared
        /// and the loop stops. An activity without a parent, or whose type has no non-public
        /// instance field named validationInfo, gives an empty result.
        /// </summary>
        public static Dictionary<string, List<ErrorItem>> GetMissingRequiredParamInfo(Activity activity)
        {
            Dictionary<string, List<ErrorItem>> missingInfo = new Dictionary<string, List<ErrorItem>>();
            if (activity.Parent == null) return missingInfo;
            
            Type type = activity.GetType();
            PropertyInfo[] propInfo = type.GetProperties();
            ActivityValidationInfo validationInfo = null;
            FieldInfo fieldInfo = type.GetField("validationInfo", BindingFlags.Instance | BindingFlags.NonPublic);
            if (fieldInfo != null)
            {
                validationInfo = fieldInfo.GetValue(activity) as ActivityValidationInfo;
            }
            else
            {
                return missingInfo;
            }
            // Only groups without a message take an index, so the first such group gets 0 and the
            // second gets 1.
            int ind = 0;
            foreach (ActivityValidationItems items in validationInfo.RequiredProperties)
            {
                // Records whether any property in the current group was found empty; it is not
                // reset for each property.
                bool isEmptyProperty = false;
                if (string.IsNullOrEmpty(items.Message))
                {
                    // The generated message is stored back into the group, so later calls find it
                    // set and reuse it.
                    items.Message = String.Format(LocalizedStrings.GetString("InputParamErrorStatement"), ind++);
                }
                missingInfo[items.Message] = new List<ErrorItem>();

                foreach (ActivityValidationItem item in items.Items)
                {
                    PropertyInfo property = GetPropertyInfo(propInfo, item.PropertyName);
                    bool isBinding = false;
                    // A set binding makes a string or enum property count as filled even when its
                    // plain value is empty.
                    System.Workflow.ComponentModel.DependencyProperty dp = System.Workflow.ComponentModel.DependencyProperty.FromName(item.PropertyName, type);
                    if (dp != null)
                    {
                        isBinding = activity.IsBindingSet(dp);
                    }
                    if (property != null)
                    {
                        string propValue = property.GetValue(activity, null) as string;
                        // Enum.ToString never returns an empty string, so an enum property is
                        // never reported by the empty-string check.
                        if (property.GetValue(activity, null) is Enum)
                        {
                            propValue = property.GetValue(activity, null).ToString();
                        }
                        // A Hashtable counts as empty when every value is an empty string, "true"
                        // or "false"; an empty table counts too. For example, values {"true", ""}
                        // mark it empty, while a value such as "5" marks it filled. Its non-empty
                        // ToString text is then used, so the check below does not report it a
                        // second time.
                        if (property.GetValue(activity, null) is System.Collections.Hashtable)
                        {
                            bool isValid = true;
                            System.Collections.Hashtable hashTable = property.GetValue(activity, null) as System.Collections.Hashtable;
                            foreach (string hashKey in hashTable.Keys)
                            {
                                string hashValue = hashTable[hashKey].ToString();
                                if (!string.IsNullOrEmpty(hashValue) && !hashValue.Equals("true") && !hashValue.Equals("false"))
                                {
                                    isValid = false;
                                }
                            }
                            if (isValid)
                            {
                                isEmptyProperty = true;
                                missingInfo[items.Message].Add(new ErrorItem(item.PropertyName, item.Message));
                            }
                            propValue = hashTable.ToString();
                        }

                        if (string.IsNullOrEmpty(propValue) && !isBinding)
                        {
                            isEmptyProperty = true;
                            missingInfo[items.Message].Add(new ErrorItem(item.PropertyName, item.Message));
                        }
                    }
                }
                // One group with every property filled means the requirements are met, so no
                // errors are returned.
                if (!isEmptyProperty)
                {
                    missingInfo.Clear();
                    break;
                }
            }
            return missingInfo;
        }
        
        /// <summary>
        /// Makes the host's Win32 window the owner of the WPF window when the service provider
        /// supplies an IWin32Window; otherwise the owner is left unchanged.
        /// </summary>
        public static void SetOwner(IServiceProvider serviceProvider, Window window)
        {
            IWin32Window win32Window = serviceProvider.GetService(typeof(IWin32Window)) as IWin32Window;
            if (win32Window != null)
            {
                WindowInteropHelper interopHelper = new WindowInteropHelper(window);
                interopHelper.Owner = win32Window.Handle;
            }
        }
        
        #region MapSequence
        /// <summary>
        /// Finds the change service through the WorkflowView of the sequence's designer, which is
        /// cast directly to DefaultMapActivityDesigner. A null sequence, or a designer without a
        /// view, gives null.
        /// </summary>
        public static IComponentChangeService GetComponentChangeService(MapSequence mapSequence)
        {
            if (mapSequence == null)
                return null;

            WorkflowView view = (mapSequence.Designer as DefaultMapActivityDesigner).View;
            if (view == null)
                return null;
            
            return ((IServiceProvider)view).GetService(typeof(IComponentChangeService)) as IComponentChangeService;
        }

        public static void RaiseComponentChanged(MapSequence mapSequence, string propertyName, object oldValue, object newValue)
        {
            IComponentChangeService changeService = GetComponentChangeService(mapSequence);
            if (changeService != null)
            {
                RaiseComponentChanged(changeService, mapSequence, propertyName, oldValue, newValue);
            }
        }

        /// <summary>
        /// A null provider, or a provider without the service, results in no notification.
        /// </summary>
        public static void RaiseComponentChanged(IServiceProvider serviceProvider, Activity activity, string propertyName, object oldValue, object newValue)
        {
            if (serviceProvider == null)
                return;
            IComponentChangeService changeService = serviceProvider.GetService(typeof(IComponentChangeService)) as IComponentChangeService;
            RaiseComponentChanged(changeService, activity, propertyName, oldValue, newValue);
        }

        /// <summary>
        /// A null or empty property name, or a name not found case-sensitively among the activity's
        /// properties, sends the notification with a null descriptor.
        /// </summary>
        public static void RaiseComponentChanged(IComponentChangeService changeService, Activity activity, string propertyName, object oldValue, object newValue)
        {
            if (changeService == null)
                return;
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(activity);
            PropertyDescriptor pd = null;
            if (!string.IsNullOrEmpty(propertyName))
            {
                pd = properties.Find(propertyName, false);
            }

            changeService.OnComponentChanged(activity, pd, oldValue, newValue);
        }
        #endregion

        #endregion

        #region External API

        /// <summary>
        /// Win32 device-context calls, used only by the DPI property.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll")]
        static extern IntPtr GetDC(HandleRef hWnd);

        [System.Runtime.InteropServices.DllImport("User32.dll")]
        static extern int ReleaseDC(HandleRef hWnd, HandleRef hDC);

        [System.Runtime.InteropServices.DllImport("GDI32.dll")]
        static extern int GetDeviceCaps(HandleRef hDC, int nIndex);
        #endregion
    }
}
