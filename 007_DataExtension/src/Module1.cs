using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// The model accessors were native imports of the map definition format library (MdfModel); they now
// read and write the model stand-in (MdfModel.cs). A relate property keeps one feature class property
// name: qualified, unqualified and alias read the same.
internal static partial class Module1
{
    public static unsafe MdfModel.RelatePropertyCollection* GetRelateProperties(MdfModel.AttributeRelate* relate)
        => (MdfModel.RelatePropertyCollection*)MdfModel.Cells.Of(relate->Model.RelatePropertys);

    public static unsafe int GetRelatePropertyCount(MdfModel.RelatePropertyCollection* relateProperties)
        => relateProperties->Model.Count;

    public static unsafe MdfModel.RelateProperty* GetRelatePropertyAt(MdfModel.RelatePropertyCollection* relateProperties, int index)
        => (MdfModel.RelateProperty*)MdfModel.Cells.Of(relateProperties->Model[index]);

    public static unsafe std.ValueHandle* GetFeatureClassProperty(MdfModel.RelateProperty* relateProperty, [MarshalAs(UnmanagedType.U1)] bool qualified)
        => std.ValueHandle.Of(relateProperty->Model.FeatureClassProperty);

    public static unsafe std.ValueHandle* GetAttributeClassProperty(MdfModel.RelateProperty* relateProperty)
        => std.ValueHandle.Of(relateProperty->Model.AttributeClassProperty);

    public static unsafe std.ValueHandle* GetFeatureClassPropertyAlias(MdfModel.RelateProperty* relateProperty)
        => std.ValueHandle.Of(relateProperty->Model.FeatureClassProperty);

    public static unsafe void SetAttributeClassProperty(MdfModel.RelateProperty* relateProperty, std.ValueHandle* value)
        => relateProperty->Model.AttributeClassProperty = value->Text;

    public static unsafe void SetFeatureClassProperty(MdfModel.RelateProperty* relateProperty, std.ValueHandle* value, std.ValueHandle* alias)
        => relateProperty->Model.FeatureClassProperty = value->Text;

    public static unsafe char* GetCharacters(std.ValueHandle* value)
        => MdfModel.Cells.Chars(value->Text);

    /// <summary>
    /// Returns the pairs of joined attributes of the named join of an extension,
    /// or null when there are none.
    /// </summary>
    internal static unsafe ArrayList GetJoinedAttributes(MdfModel.Extension* pExtension, string JoinName)
    {
        // A null extension, an unknown join name or a relate without a property collection all
        // fall through to the same null result.
        if (pExtension != null)
        {
            MdfModel.AttributeRelate* pRelate = FindAttributeRelate(pExtension, JoinName);
            if (pRelate != null)
            {
                MdfModel.RelatePropertyCollection* pRelateProps = GetRelateProperties(pRelate);
                // A found relate with zero properties yields null rather than an empty list, so
                // callers must treat null and "no pairs" alike.
                if (pRelateProps != null && GetRelatePropertyCount(pRelateProps) > 0)
                    return GetJoinedAttributes(pRelateProps);
            }
        }
        return null;
    }

    /// <summary>
    /// Returns one string pair per relate property: the feature class property
    /// followed by the attribute class property.
    /// </summary>
    internal static unsafe ArrayList GetJoinedAttributes(MdfModel.RelatePropertyCollection* pRelateProps)
    {
        // Unlike the extension overload, a null collection here throws instead of returning null,
        // so callers must check it first.
        if (pRelateProps == null)
            throw new ArgumentException("GetJoinedAttributes(MdfModel::RelatePropertyCollection*)");

        // The capacity is only a hint; the loop re-reads the count each pass, so the list always
        // holds exactly one pair per property at the time of each check.
        ArrayList joinedAttributes = new ArrayList(GetRelatePropertyCount(pRelateProps));
        for (int i = 0; i < GetRelatePropertyCount(pRelateProps); i++)
        {
            MdfModel.RelateProperty* pRelateProp = GetRelatePropertyAt(pRelateProps, i);
            // Each element is a two-string array, not a string, so callers cast entries to
            // string[] and read index 0 for the feature side and 1 for the attribute side.
            string[] pair = new string[2];
            // Reads the unqualified name (qualified: false); the copy in CopyRelateProperty reads
            // it qualified, so the two can differ for the same property.
            pair[0] = new string(GetCharacters(GetFeatureClassProperty(pRelateProp, false)));
            pair[1] = new string(GetCharacters(GetAttributeClassProperty(pRelateProp)));
            joinedAttributes.Add(pair);
        }
        return joinedAttributes;
    }

    /// <summary>
    /// Copies the property mapping of one relate property to another.
    /// </summary>
    internal static unsafe void CopyRelateProperty(MdfModel.RelateProperty* srcObj, MdfModel.RelateProperty* targetObj)
    {
        SetAttributeClassProperty(targetObj, GetAttributeClassProperty(srcObj));
        // The feature class property is read qualified and written together with its alias in one
        // call, so the target receives both.
        SetFeatureClassProperty(targetObj, GetFeatureClassProperty(srcObj, true), GetFeatureClassPropertyAlias(srcObj));
    }

    /// <summary>
    /// Adds the member if the set does not contain it yet.
    /// </summary>
    /// <returns>true if the member was added</returns>
    internal static bool AddUnique(ArrayList saSet, string sMember)
    {
        // Contains compares with Equals, so string matching is ordinal and case-sensitive; a null
        // member can be added once and is then found.
        if (!saSet.Contains(sMember))
        {
            saSet.Add(sMember);
            // The result lets callers tell a new member from a duplicate without a second lookup.
            return true;
        }
        return false;
    }
}
