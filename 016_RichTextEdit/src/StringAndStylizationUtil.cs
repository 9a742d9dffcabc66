/*
 * Copies a managed string onto the end of a native wide string, and looks up a symbol's parameter
 * default or a symbol instance's override value by name. Both lookups scan their collection in
 * order, copy the first match into the output and return true, or return false with the output
 * left unchanged.
 */
using System;
using System.Runtime.InteropServices;

internal static unsafe class CStringUtil
{
	internal static bool StringToPstr(string strIn, std.wstring* outResults)
	{
		// The unmanaged null-terminated UTF-16 copy is appended to whatever outResults already
		// holds, then freed; a zero pointer, as for a null string, yields false.
		IntPtr intPtr = Marshal.StringToHGlobalUni(strIn);
		if (intPtr != IntPtr.Zero)
		{
			std.wstring.Append(outResults, (char*)intPtr.ToPointer());
			Marshal.FreeHGlobal(intPtr);
			return true;
		}
		return false;
	}
}

internal static unsafe class CStylizationUtil
{
	internal static bool _GetParameterValue(MdfModel.SimpleSymbolDefinition* pSymbol, std.wstring* inString, std.wstring* outString)
	{
		MdfModel.ParameterCollection* parameters = MdfModel.SimpleSymbolDefinition.GetParameters(pSymbol);
		for (int index = 0; index < MdfModel.ParameterCollection.GetCount(parameters); index++)
		{
			MdfModel.Parameter* parameter = MdfModel.ParameterCollection.GetAt(parameters, index);
			// Only the first parameter with this name counts; later duplicates are never reached.
			if (std.wstring.IsEqual(MdfModel.Parameter.GetName(parameter), inString))
			{
				std.wstring.Assign(outString, MdfModel.Parameter.GetDefaultValue(parameter));
				return true;
			}
		}
		return false;
	}

	internal static bool _GetParameterOverrideValue(MdfModel.SymbolInstance* pSymbInstance, std.wstring* inString, std.wstring* outString)
	{
		MdfModel.OverrideCollection* overrides = MdfModel.SymbolInstance.GetOverrides(pSymbInstance);
		for (int index = 0; index < MdfModel.OverrideCollection.GetCount(overrides); index++)
		{
			MdfModel.Override* mdfOverride = MdfModel.OverrideCollection.GetAt(overrides, index);
			// Matching is on the override's attribute name, and the first match wins.
			if (std.wstring.IsEqual(MdfModel.Override.GetAttributeName(mdfOverride), inString))
			{
				std.wstring.Assign(outString, MdfModel.Override.GetValue(mdfOverride));
				return true;
			}
		}
		return false;
	}
}
