/*
 * Describes one property for a property grid: its display name, category, description, default
 * value, and the type, editor and converter as type-name strings. A PropertyConverters value is
 * mapped to a converter's assembly-qualified name. That name is resolved by reflection on every
 * string conversion, and searchFor uses the same conversion to find text in the default value.
 * PropertySpecWithMemberName adds a member name and an optional validator that can flag a
 * PropertySpecEventArgs as invalid. PropertySpecWithMemberNameAndObject also holds the edited
 * object, and its constructors write shared state on AliasEditor and TagsEditorForm, so whichever
 * spec was built most recently sets what those editors see.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing.Design;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AutoCAD.Customization
{
	public class PropertySpec
	{
		/// <summary>
		/// Built on the first call to isCapitalFirstLowercaseRest and reused by later calls.
		/// </summary>
		static Regex r;

		/// <summary>
		/// Accepts one capital letter followed only by lowercase letters, hyphens, spaces and the
		/// digits 1 and 2. For example, "Display name" matches but "Display Name" fails on its
		/// second capital. The two listed literals are accepted even though they break the pattern.
		/// </summary>
		static bool isCapitalFirstLowercaseRest(string name)
		{
			if (r == null)
				r = new Regex("^[A-Z][-a-z 12]*$");

			// Strips "ey(s)" before matching, so "Shortcut key(s)" becomes "Shortcut k", which
			// then matches.
			name = name.Replace("ey(s)", "");

			return "DIESEL expression" == name || "Docked/Floating" == name || r.Match(name).Success;
		}

		private System.Attribute[] attributes;
		private string category;
		private object defaultValue;
		private string description;
		private string editor;
		private string name;
		private string type;
		private string typeConverter;
		protected bool readOnly = false; // Whether the value can be set to anything else by the user.

		/// <summary>
		/// Each overload that takes a System.Type stores only type.AssemblyQualifiedName, so
		/// passing a null Type throws before any field is set.
		/// </summary>
		public PropertySpec(string name, string type) :
			this(name, type, null, null, null)
		{
		}

		public PropertySpec(string name, System.Type type) :
			this(name, type.AssemblyQualifiedName, null, null, null)
		{
		}

		public PropertySpec(string name, string type, string category) :
			this(name, type, category, null, null)
		{
		}

		public PropertySpec(string name, System.Type type, string category) :
			this(name, type.AssemblyQualifiedName, category, null, null)
		{
		}

		public PropertySpec(string name, string type, string category, string description) :
			this(name, type, category, description, null)
		{
		}

		/// <summary>
		/// Core constructor that every other overload reaches. The editor and converter names stay
		/// null here, and only the PropertyConverters overload fills them in.
		/// </summary>
		public PropertySpec(string name, string type, string category, string description, object defaultValue)
		{
			this.name = name;
			this.type = type;
			this.category = category;
			this.description = description;
			this.defaultValue = defaultValue;
			this.attributes = null;
		}

		public PropertySpec(string name, System.Type type, string category, string description, object defaultValue) :
			this(name, type.AssemblyQualifiedName, category, description, defaultValue)
		{
		}

		/// <summary>
		/// Maps the enum value to an assembly-qualified converter type name, which Converter()
		/// later loads by reflection.
		/// </summary>
		public PropertySpec(string name, string type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter) :
			this(name, type, category, description, defaultValue)
		{
			this.editor = editor;

			switch (typeConverter)
			{
				case PropertyConverters.StringCollectionConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.StringCollectionConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.DefaultGroupConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.DefaultGroupConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.EnumDescConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.EnumDescConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.EnumDescConverterESWOrientLeftRight:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.EnumDescConverterESWOrientLeftRight).AssemblyQualifiedName;
					break;

				case PropertyConverters.EnumDescConverterToolbarControlType:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.EnumDescConverterToolbarControlType).AssemblyQualifiedName;
					break;

				case PropertyConverters.EnumDescConverterKnownControlType:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.EnumDescConverterKnownControlType).AssemblyQualifiedName;
					break;

				case PropertyConverters.LocalizedBooleanConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.LocalizedBooleanConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.NumberErrorReflector:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.NumberErrorReflector).AssemblyQualifiedName;
					break;

				case PropertyConverters.ControlConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.ControlConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.FlyoutStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.FlyoutStyleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.ButtonStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.ButtonStyleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.OrientationConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.OrientationConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.VisibilityConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.VisibilityConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonSeparatorStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonSeparatorStyleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonPanelResizeStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonPanelResizeStyleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonPanelOrientConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonPanelOrientConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonFoldPanelResizeStyleConverter:
					// The three fold/row panel cases use the generic CommonEnumConverter closed
					// over their own enum, so each stored name differs by its type argument.
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.CommonEnumConverter<RibbonFoldPanelResizeStyle>).AssemblyQualifiedName;
					break;
				case PropertyConverters.RibbonFoldPanelItemSizeConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.CommonEnumConverter<RibbonFoldPanelItemSize>).AssemblyQualifiedName;
					break;
				case PropertyConverters.RibbonRowPanelResizeStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.CommonEnumConverter<RibbonRowPanelResizeStyle>).AssemblyQualifiedName;
					break;

				case PropertyConverters.YesNoIgnoreConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.YesNoIgnoreToggleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonSplitButtonListStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonSplitButtonListStyleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonImageSizeConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonImageSizeConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.RibbonSplitButtonBehaviorConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonSplitButtonBehaviorConverter).AssemblyQualifiedName;
					break;
				case PropertyConverters.RibbonButtonStyleConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.RibbonButtonStyleConverter).AssemblyQualifiedName;
					break;

				case PropertyConverters.GalleryDisplayModeConverter:
					this.typeConverter = typeof(Autodesk.AutoCAD.Customization.GalleryDisplayModeConverter).AssemblyQualifiedName;
					break;

				// Any value without a case stores an empty name, which ConvertToString and
				// ConvertFromString treat the same as null: no conversion.
				default:
					this.typeConverter = "";
					break;
			}
		}

		public PropertySpec(string name, System.Type type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter) :
			this(name, type.AssemblyQualifiedName, category, description, defaultValue, editor, typeConverter)
		{
		}

		/// <summary>
		/// No constructor sets this, so it stays null unless a caller assigns it.
		/// </summary>
		public Attribute[] Attributes
		{
			get { return attributes; }
			set { attributes = value; }
		}

		public string Category
		{
			get { return category; }
			set { category = value; }
		}

		/// <summary>
		/// The setter accepts any assembly-qualified name. It must resolve through Type.GetType for
		/// the conversion methods to work.
		/// </summary>
		public string ConverterTypeName
		{
			get { return typeConverter; }
			set { typeConverter = value; }
		}

		public object DefaultValue
		{
			get { return defaultValue; }
			set { defaultValue = value; }
		}

		public string Description
		{
			get { return description; }
			set { description = value; }
		}

		public string EditorTypeName
		{
			get { return editor; }
			set { editor = value; }
		}

		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		public string TypeName
		{
			get { return type; }
			set { type = value; }
		}

		public bool ReadOnly
		{
			get { return readOnly; }
			set { readOnly = value; }
		}

		/// <summary>The named converter, made as the property grid makes it: given the property's type
		/// where it takes one (the enum converters).</summary>
		private TypeConverter Converter()
		{
			// A new converter is created on every call. If the converter has a constructor taking
			// a System.Type, it gets the property's own type resolved from TypeName, so an enum
			// converter is told which enum it is converting; otherwise the parameterless
			// constructor is used.
			System.Type converterType = System.Type.GetType(typeConverter);
			return (TypeConverter)(converterType.GetConstructor(new[] { typeof(System.Type) }) != null
				? System.Activator.CreateInstance(converterType, System.Type.GetType(type))
				: System.Activator.CreateInstance(converterType));
		}

		/// <summary>
		/// A string passes through unchanged. Any other value goes through the converter, or comes
		/// back as null when there is no converter name; for example, 5 with no converter gives
		/// null.
		/// </summary>
		public string ConvertToString(object o)
		{
			var str = o as string;

			if (str == null && typeConverter != null && typeConverter != "")
			{
				str = Converter().ConvertToString(o);
			}

			return str;
		}

		/// <summary>
		/// A null input, or a spec with no converter name, returns the input string itself, so
		/// callers may get a string back rather than a value of TypeName.
		/// </summary>
		public object ConvertFromString(string valueString)
		{
			object result = valueString;

			if (valueString != null && typeConverter != null && typeConverter != "")
			{
				result = Converter().ConvertFromString(valueString);
			}

			return result;
		}

		/// <summary>
		/// Searches the property spec for any occurrences of the given string.
		/// If anything is found, the method returns an array-list of the starting
		/// indicies of said occurences.
		/// </summary>
		/// <param name="searchString"></param>
		/// <returns></returns>
		public ArrayList searchFor(string searchString, bool ignoreCase)
		{
			// Stays null when nothing is found, so callers get null rather than an empty list.
			ArrayList occurrences = null;

			// Only the default value is searched, not the name, category or description.
			string str = defaultValue is string ? (string)defaultValue : null;

			// If the converter name is empty, ConvertToString still returns null for a non-string
			// value, so the search is skipped.
			if (str == null && typeConverter != null)
			{
				str = ConvertToString(defaultValue);
			}

			if (str != null)
			{
				if (ignoreCase)
				{
					// Only the searched text is lowercased; searchString is used as passed.
					str = str.ToLower();
				}

				// Matches do not overlap, because the next search starts at index plus searchLen.
				// For "aaaa" searched for "aa" this gives 0 and 2. An empty search string
				// advances the index by one, so it matches at every position.
				int index = 0;
				int searchLen = searchString.Length;

				while (index > -1 && index < str.Length)
				{
					index = str.IndexOf(searchString, index);

					if (index > -1)
					{
						if (occurrences == null)
						{
							occurrences = new ArrayList();
						}

						occurrences.Add(index);

						index += Math.Max(searchLen, 1);
					}
				}
			}

			return occurrences;
		}

		/// <summary>
		/// The base spec accepts every value; PropertySpecWithMemberName overrides this to consult
		/// its validator.
		/// </summary>
		public virtual bool isValid(PropertySpecEventArgs e)
		{
			return true;
		}
	}

	/// <summary>
	/// Adds the name of the member the property maps to, which is fixed at construction and has no
	/// setter.
	/// </summary>
	public class PropertySpecWithMemberName : PropertySpec
	{
		string m_memberName;

		public PropertySpecWithMemberName(string memberName, string name, System.Type type, string category, string description, object defaultValue) :
			base(name, type, category, description, defaultValue)
		{
			m_memberName = memberName;
		}

		public PropertySpecWithMemberName(string memberName, string name, System.Type type, string category, string description, object defaultValue, bool readOnly) :
			base(name, type, category, description, defaultValue)
		{
			m_memberName = memberName;
			// Goes through the ReadOnly property, which sets the same protected field that
			// PropertySpecWithMemberNameAndObject writes directly.
			this.ReadOnly = readOnly;
		}

		public PropertySpecWithMemberName(string memberName, string name, System.Type type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter) :
			base(name, type, category, description, defaultValue, editor, typeConverter)
		{
			m_memberName = memberName;
		}

		public PropertySpecWithMemberName(string memberName, string name, System.Type type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter, string validator) :
			base(name, type, category, description, defaultValue, editor, typeConverter)
		{
			m_memberName = memberName;

			// The validator is named by type string. It is kept only if the type loads, has a
			// public parameterless constructor and implements IValidator; otherwise Validator
			// stays null and isValid relies on e.Invalid alone.
			Type validatorType = Type.GetType(validator);
			if (validatorType != null)
			{
				ConstructorInfo ci = validatorType.GetConstructor(Type.EmptyTypes);

				if (ci != null)
				{
					this.Validator = ci.Invoke(new Object[] { }) as IValidator;
				}
			}
		}

		public PropertySpecWithMemberName(string memberName, string name, System.Type type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter, bool readOnly) :
			base(name, type, category, description, defaultValue, editor, typeConverter)
		{
			m_memberName = memberName;
			this.ReadOnly = readOnly;
		}

		public string MemberName
		{
			get { return m_memberName; }
		}

		IValidator m_validator;

		public IValidator Validator
		{
			get { return m_validator; }
			set { m_validator = value; }
		}

		/// <summary>
		/// Only ever sets Invalid to true and never clears it, so an Invalid flag already set on e
		/// by a caller or an earlier check still makes this return false.
		/// </summary>
		public override bool isValid(PropertySpecEventArgs e)
		{
			if (m_validator != null)
				if (!m_validator.isValid(e))
					e.Invalid = true;

			return !e.Invalid;
		}
	}

	/// <summary>
	/// Also keeps the object being edited. Its constructors prime the alias and tag editors from
	/// that object's parent collections.
	/// </summary>
	public class PropertySpecWithMemberNameAndObject : PropertySpecWithMemberName
	{
		object m_obj;

		/// <summary>
		/// Writes a shared value on AliasEditor, so it affects every later use of that editor, not
		/// just this spec.
		/// </summary>
		void AliasEditorHackHelper(StringCollection val)
		{
			AliasEditor.ExistingAliases = val;
		}

		/// <summary>
		/// Clears the aliases only when this spec's editor is AliasEditor. The object check that
		/// follows runs for every spec, whatever its editor. Only the first type that matches,
		/// tried in the order PopMenu, ToolPanel, Toolbar, Panel, supplies the alias list from its
		/// parent's collection.
		/// </summary>
		void AliasEditorHack()
		{
			// Overloads that do not take an editor leave EditorTypeName null, so for them this
			// clearing step is skipped.
			if (this.EditorTypeName != null && this.EditorTypeName == "Autodesk.AutoCAD.Customization.AliasEditor")
				AliasEditorHackHelper(null);

			PopMenu measurePopMenu = m_obj as PopMenu;
			ToolPanel measureToolpanel = m_obj as ToolPanel;
			Toolbar measureToolbar = m_obj as Toolbar;
			Panel measurePanel = m_obj as Panel;

			if (measurePopMenu != null)
				AliasEditorHackHelper(measurePopMenu.Parent.PopMenus.AllAliases);
			else if (measureToolpanel != null)
				AliasEditorHackHelper(measureToolpanel.Parent.ToolPanels.AllAliases);
			else if (measureToolbar != null)
				AliasEditorHackHelper(measureToolbar.Parent.Toolbars.AllAliases);
			else if (measurePanel != null)
				AliasEditorHackHelper(measurePanel.Parent.Panels.AllAliases);
		}

		/// <summary>
		/// Same pattern for tags: the shared tags are cleared only when this spec uses TagsEditor,
		/// then the first matching object type sets the existing tags and the macro name.
		/// </summary>
		void TagsEditorHack()
		{
			if (EditorTypeName != null && EditorTypeName == "Autodesk.AutoCAD.Customization.TagsEditor")
				TagsEditorForm.ExistingTags = null;

			Macro macro = m_obj as Macro;
			MenuMacro menumacro = m_obj as MenuMacro;
			PopMenuItem pmitem = m_obj as PopMenuItem;
			ToolbarButton tb = m_obj as ToolbarButton;
			MenuAccelerator acc = m_obj as MenuAccelerator;

			if (macro != null)
			{
				// A Macro reaches the macro collection through two Parent steps, while a MenuMacro
				// needs only one.
				TagsEditorForm.ExistingTags = macro.Parent.Parent.MenuMacros.AllTags;
				TagsEditorForm.MacroName = macro.Name;
			}
			else if (menumacro != null)
			{
				TagsEditorForm.ExistingTags = menumacro.Parent.MenuMacros.AllTags;
				TagsEditorForm.MacroName = menumacro.macro.Name;
			}
			else if (pmitem != null)
			{
				// Separators have no macro reference, so for them both shared values are left as
				// they were: null if this spec uses TagsEditor, otherwise whatever an earlier spec
				// set.
				if (!pmitem.IsSeparator)
				{
					TagsEditorForm.ExistingTags = pmitem.MenuMacroReference.Parent.MenuMacros.AllTags;
					TagsEditorForm.MacroName = pmitem.MenuMacroReference.macro.Name;
				}
			}
			else if (tb != null)
			{
				if (!tb.IsSeparator)
				{
					TagsEditorForm.ExistingTags = tb.MenuMacroReference.Parent.MenuMacros.AllTags;
					TagsEditorForm.MacroName = tb.MenuMacroReference.macro.Name;
				}
			}
			else if (acc != null)
			{
				TagsEditorForm.ExistingTags = acc.MenuMacroReference.Parent.MenuMacros.AllTags;
				TagsEditorForm.MacroName = acc.MenuMacroReference.macro.Name;
			}
		}

		public PropertySpecWithMemberNameAndObject(object obj, string memberName, string name, System.Type type, string category, string description, object defaultValue) :
			base(memberName, name, type, category, description, defaultValue)
		{
			// Must be assigned before the two helper calls below, because both read m_obj to
			// choose what to set.
			m_obj = obj;

			AliasEditorHack();
			TagsEditorHack();
		}

		public PropertySpecWithMemberNameAndObject(object obj, string memberName, string name, System.Type type, string category, string description, object defaultValue, bool readOnly) :
			base(memberName, name, type, category, description, defaultValue)
		{
			m_obj = obj;
			// Written after the base constructor, so it overrides the default false value set in
			// PropertySpec.
			this.readOnly = readOnly;

			AliasEditorHack();
			TagsEditorHack();
		}

		/// <summary>
		/// Takes readOnly last, after the editor and converter, which differs from the parameter
		/// order of the other overloads.
		/// </summary>
		public PropertySpecWithMemberNameAndObject(object obj, string memberName, string name, System.Type type, string category, string description, object defaultValue, string typeEditor, PropertyConverters converter, bool readOnly) :
			base(memberName, name, type, category, description, defaultValue, typeEditor, converter)
		{
			m_obj = obj;
			this.readOnly = readOnly;

			AliasEditorHack();
			TagsEditorHack();
		}

		public PropertySpecWithMemberNameAndObject(object obj, string memberName, string name, System.Type type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter) :
			base(memberName, name, type, category, description, defaultValue, editor, typeConverter)
		{
			m_obj = obj;

			AliasEditorHack();
			TagsEditorHack();
		}

		public PropertySpecWithMemberNameAndObject(object obj, string memberName, string name, System.Type type, string category, string description, object defaultValue, string editor, PropertyConverters typeConverter, string validator) :
			base(memberName, name, type, category, description, defaultValue, editor, typeConverter, validator)
		{
			m_obj = obj;

			AliasEditorHack();
			TagsEditorHack();
		}

		public object Obj
		{
			get { return m_obj; }
		}
	}

	/// <summary>
	/// Carries the spec, the proposed value and the owning bag to validators. Invalid starts false
	/// and is raised by isValid.
	/// </summary>
	public class PropertySpecEventArgs : EventArgs
	{
		private PropertySpec property;
		private object val;
		private PropertyBag bag;
		private bool invalid = false;

		public PropertySpecEventArgs(PropertySpec property, object val, PropertyBag bag)
		{
			this.property = property;
			this.val = val;
			this.bag = bag;
		}

		public PropertySpec Property
		{
			get
			{
				return property;
			}
		}

		/// <summary>
		/// Settable, so a handler can replace the value before it is applied.
		/// </summary>
		public object Value
		{
			get
			{
				return val;
			}
			set
			{
				val = value;
			}
		}

		public PropertyBag Bag
		{
			get
			{
				return bag;
			}
		}

		/// <summary>
		/// Once raised, the flag stays raised unless a handler clears it, because isValid only ever
		/// sets it to true.
		/// </summary>
		public bool Invalid
		{
			get
			{
				return invalid;
			}
			set
			{
				invalid = value;
			}
		}
	}
}
