/*
 * Helpers for a map uploader: they rewrite XML schema text, look up named feature-source
 * parameters, and pick temp paths and file types. The three ANSI helpers form one lifecycle:
 * AllocAnsiString stores a pointer to an unmanaged copy, GetAnsiStringPointer reads it back, and
 * FreeAnsiString must release it once.
 */
#pragma warning disable 1591

using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.MapPublish;

internal partial class Module1
{
    /// <summary>
    /// Writes the unmanaged ANSI copy's address into the first pointer-sized slot of target and
    /// returns target, so calls can be chained.
    /// </summary>
    internal static unsafe StringToAnsi* AllocAnsiString(StringToAnsi* target, string str)
    {
        IntPtr ansi = Marshal.StringToHGlobalAnsi(str);
        *(void**)target = ansi.ToPointer();
        return target;
    }

    /// <summary>
    /// Frees the pointer from that same slot; call it only once per AllocAnsiString.
    /// </summary>
    internal static unsafe void FreeAnsiString(StringToAnsi* target)
    {
        IntPtr ansi = new IntPtr(*(void**)target);
        Marshal.FreeHGlobal(ansi);
    }

    internal static unsafe sbyte* GetAnsiStringPointer(StringToAnsi* target)
    {
        return *(sbyte**)target;
    }

    internal static unsafe string EnsureImageGeometry(AcMapMgpUploader* uploader, string xmlSchema)
    {
        // Runs only when no "<Geometry>Image" exists yet; Replace then prefixes every "<Geometry>"
        // occurrence, not just the first.
        if (xmlSchema.IndexOf("<Geometry>Image") < 0)
        {
            xmlSchema = xmlSchema.Replace("<Geometry>", "<Geometry>Image");
        }
        return xmlSchema;
    }

    /// <summary>
    /// Returns the schema unchanged.
    /// </summary>
    internal static string FixMapSchemaForTux(string mapSchema)
    {
        return mapSchema;
    }

    internal static unsafe string CreateUniqueTempPath(AcMapMgpUploader* uploader, string baseName, string extension)
    {
        int suffix = 0;
        string directory = Path.Combine(Path.GetTempPath(), baseName);
        // With baseName "Map", an existing %TEMP%\Map leads to trying Map_0, then Map_1, and so on
        // until a free name is found.
        while (Directory.Exists(directory))
        {
            directory = Path.Combine(Path.GetTempPath(), baseName + "_" + suffix.ToString());
            suffix++;
        }
        // Only the directory is created; the returned file path, such as ...\Map_0\Map.xml, does
        // not exist yet.
        string path = directory + "\\" + baseName + extension;
        Directory.CreateDirectory(directory);
        return path;
    }

    internal static unsafe void ThrowUnsupportedLayer(AcMapMgpUploader* uploader, AcMapMgpLayer* pLayer)
    {
        // Always throws, whatever the layer.
        throw new Exception();
    }

    internal static unsafe bool IsMetafileExtension(AcMapMgpUploader* uploader, string filepath)
    {
        // Lower-casing with the invariant culture makes ".EMF" and ".Wmf" match too.
        string extension = Path.GetExtension(filepath).ToLower(CultureInfo.InvariantCulture);
        return string.Compare(".emf", extension) == 0 || string.Compare(".wmf", extension) == 0;
    }

    internal static unsafe string GetResourceName(AcMapMgpUploader* uploader, AcMapMgpResource* pResource)
    {
        // Always returns null.
        return null;
    }

    internal static unsafe void ReplaceAllUris(AcMapMgpUploader* uploader, std.WideString* xmlSchema, std.WideString* oldUri, std.WideString* newUri)
    {
        int oldLength = (int)GetWideStringLength(oldUri);
        int newLength = (int)GetWideStringLength(newUri);
        ulong position = FindWideString(xmlSchema, oldUri, 0ul);
        while ((long)position != *(long*)WideStringNoPosition)
        {
            AssignWideString(xmlSchema, ReplaceWideString(xmlSchema, position, (ulong)oldLength, newUri));
            // The search resumes after the inserted text, so a newUri that contains oldUri is not
            // matched again.
            position = (ulong)(int)FindWideString(xmlSchema, oldUri, (ulong)newLength + position);
        }
    }

    /// <summary>
    /// Linear scan that returns the first exact name match, or -1 when none matches; both lookups
    /// below rely on it.
    /// </summary>
    internal static unsafe int FindParameterIndex(AcMapMgpUploader* uploader, MdfModel.GeometryBlock56* parameters, char* name)
    {
        int count = GetParameterCount(parameters);
        for (int index = 0; index < count; index++)
        {
            if (CompareWideString(GetParameterName(GetParameterAt(parameters, index)), name) == 0)
            {
                return index;
            }
        }
        return -1;
    }

    internal static unsafe bool HasNamedParameter(AcMapMgpUploader* uploader, MdfModel.FeatureSource* featureSource, char* name)
    {
        MdfModel.GeometryBlock56* parameters = GetFeatureSourceParameters(featureSource);
        return FindParameterIndex(uploader, parameters, name) >= 0;
    }

    internal static unsafe char* GetNamedParameterValue(AcMapMgpUploader* uploader, MdfModel.FeatureSource* featureSource, char* name)
    {
        MdfModel.GeometryBlock56* parameters = GetFeatureSourceParameters(featureSource);
        int index = FindParameterIndex(uploader, parameters, name);
        if (index >= 0)
        {
            // Returns a pointer into the parameter's own string, not a copy.
            return GetWideStringBuffer(GetParameterValue(GetParameterAt(parameters, index)));
        }
        return null;
    }

    internal static unsafe string BuildXmlDocument(AcMapMgpUploader* uploader, std.WideString* sXML)
    {
        string xml = new string(GetWideStringBuffer(sXML));
        xml = xml.Replace("\n", Environment.NewLine);
        // Puts a UTF-8 XML declaration and one blank line before the body.
        return "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" + Environment.NewLine + Environment.NewLine + xml;
    }
}
