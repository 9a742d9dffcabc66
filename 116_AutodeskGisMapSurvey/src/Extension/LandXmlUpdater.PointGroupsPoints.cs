/*
 * Copies field values between survey point-group and survey point option objects and LandXML
 * CgPoints and CgPoint records for schema versions 10, 11 and 12. Each UpdateFromTo overload
 * copies from its first argument into its second. When writing LandXML, a field is copied only if
 * the options object's IsNull check for that property name is false. Typed values go through
 * UnivTypeConverter, and the matching Specified flag is set only when the conversion returns
 * non-null. When reading LandXML, optional value fields are taken only when their Specified flag
 * is set, and reference fields only when non-null. Coordinates travel in a Points array ordered Y,
 * X, Z.
 */
using System;
using Autodesk.Gis.Map.Survey.ImportExport;
using LandXML12 = Autodesk.Gis.Map.Survey.ImportExport.LandXML12;
using LandXML11 = Autodesk.Gis.Map.Survey.ImportExport.LandXML11;
using LandXML10 = Autodesk.Gis.Map.Survey.ImportExport.LandXML10;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;

namespace Autodesk.Gis.Map.Survey.Extension
{
	public abstract partial class LandXmlUpdater
	{
    #region Point group Updaters
    #region version 10
    #endregion
    #region version 11
    /// <summary>
    /// Writes group options into a version 11 CgPoints. Options that IsNull reports as unset leave
    /// the existing values on rpoint untouched, so repeated calls only overlay the fields that are
    /// set.
    /// </summary>
    public static void UpdateFromTo(SurveyPointGroupIo options, LandXML11.CgPoints rpoint)
    {

      if (!options.IsNull("Name")) rpoint.name = options.Name;
      if (!options.IsNull("Description")) rpoint.desc = options.Description;
      if (!options.IsNull("State"))
      {
        object obj = null;
        // A null conversion result leaves both state and stateSpecified as they were. Setting
        // stateSpecified is what makes XmlSerializer emit this optional enum value.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.stateType), options.State);
        if (obj != null)
        {
          rpoint.state = (LandXML11.stateType)obj;
          rpoint.stateSpecified = true;
        }
      }
      if (!options.IsNull("Code")) rpoint.code = options.Code;
      if (!options.IsNull("ZoneNumber"))
      {
        object obj = null;
        // The zone number is stored on the LandXML side as a string; the readers in this class
        // convert it back to Int16.
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.ZoneNumber);
        if (obj != null)
          rpoint.zoneNumber = (string)obj;
      }
      if (!options.IsNull("DTMAttribute"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.DTMAttributeType), options.DTMAttribute);
        if (obj != null)
        {
          rpoint.DTMAttribute = (LandXML11.DTMAttributeType)obj;
          rpoint.DTMAttributeSpecified = true;
        }
      }

    }
    #endregion
    #region version 12
    /// <summary>
    /// Reads a version 12 CgPoints into group options. Null references and unspecified enums leave
    /// the corresponding option values unchanged.
    /// </summary>
    public static void UpdateFromTo(LandXML12.CgPoints rpoint, SurveyPointGroupIo options)
    {
      if (rpoint.name != null) options.Name = rpoint.name;
      if (rpoint.desc != null) options.Description = rpoint.desc;
      object obj = null;
      if (rpoint.stateSpecified)
      {
        // The enum value is handed to the options object in its string form.
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.state);
        if (obj != null)
          options.State = (string)obj;
      }
      if (rpoint.code != null) options.Code = rpoint.code;
      obj = null;
      // The conversion is attempted on every call because zoneNumber has no Specified flag. A null
      // result keeps the previous ZoneNumber.
      obj = UnivTypeConverter.ConvertToType(typeof(Int16), rpoint.zoneNumber);
      if (obj != null)
        options.ZoneNumber = (Int16)obj;
      obj = null;
      if (rpoint.DTMAttributeSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.DTMAttribute);
        if (obj != null)
          options.DTMAttribute = (string)obj;
      }
    }
    /// <summary>
    /// Writes group options into a version 12 CgPoints using the same IsNull and Specified rules as
    /// the version 11 writer, but with the version 12 enum types.
    /// </summary>
    public static void UpdateFromTo(SurveyPointGroupIo options, LandXML12.CgPoints rpoint)
    {
      if (!options.IsNull("Name")) rpoint.name = options.Name;
      if (!options.IsNull("Description")) rpoint.desc = options.Description;
      if (!options.IsNull("State"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.stateType), options.State);
        if (obj != null)
        {
          rpoint.state = (LandXML12.stateType)obj;
          rpoint.stateSpecified = true;
        }
      }
      if (!options.IsNull("Code")) rpoint.code = options.Code;
      if (!options.IsNull("ZoneNumber"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.ZoneNumber);
        if (obj != null)
          rpoint.zoneNumber = (string)obj;
      }
      if (!options.IsNull("DTMAttribute"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.DTMAttributeType), options.DTMAttribute);
        if (obj != null)
        {
          rpoint.DTMAttribute = (LandXML12.DTMAttributeType)obj;
          rpoint.DTMAttributeSpecified = true;
        }
      }
    }
    #endregion
    #endregion

    #region Surveypoint Updaters

    #region version 10
    /// <summary>
    /// Reads a version 10 CgPoint into point options, including the coordinates held in Points.
    /// </summary>
    public static void UpdateFromTo(LandXML10.CgPoint rpoint, SurveyPointIo options)
    {
      if (rpoint.surveyVerticalOrder != null)
        options.SurveyVerticalOrder = rpoint.surveyVerticalOrder;
      if (rpoint.surveyHorizontalOrder != null)
        options.SurveyHorizontalOrder = rpoint.surveyHorizontalOrder;
      object obj = null;
      if (rpoint.pntSurvSpecified)
      {
        // The sideshot value is mapped to the literal "sideshot" directly. Every other survey
        // point type goes through the converter.
        if (rpoint.pntSurv == LandXML10.survPntType.sideshot)
          options.SurveyPointType = "sideshot";
        else
        {
          obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.pntSurv);
          if (obj != null)
            options.SurveyPointType = (string)obj;
        }
      }
      if (rpoint.surveyOrder != null)
        options.SurveyOrder = rpoint.surveyOrder;
      obj = null;
      // Read on every call, as in the group reader; a null conversion result keeps the current
      // ZoneNumber.
      obj = UnivTypeConverter.ConvertToType(typeof(Int16), rpoint.zoneNumber);
      if (obj != null)
        options.ZoneNumber = (Int16)obj;
      obj = null;
      if (rpoint.roleSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.role);
        if (obj != null)
          options.RoleType = (string)obj;
      }
      obj = null;
      if (rpoint.timeStampSpecified)
      {
        // The string timestamp becomes a DateTime here; the matching writer converts it back to a
        // string.
        obj = UnivTypeConverter.ConvertToType(typeof(DateTime), rpoint.timeStamp);
        if (obj != null)
          options.TimeStamp = (DateTime)obj;
      }
      obj = null;
      if (rpoint.DTMAttributeSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.DTMAttribute);
        if (obj != null)
          options.DTMAttribute = (string)obj;
      }
      obj = null;
      if (rpoint.stateSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.state);
        if (obj != null)
          options.State = (string)obj;
      }
      if (rpoint.code != null) options.Code = rpoint.code;
      if (rpoint.desc != null) options.Description = rpoint.desc;
      if (rpoint.name != null) options.Name = rpoint.name;
      if (rpoint.oID != null) options.OriginalObjectId = rpoint.oID;

      // Index 0 is Y, 1 is X and 2 is Z. A shorter array sets only the leading coordinates. For
      // example, a length-2 array sets Y and X and leaves Z unchanged.
      if (rpoint.Points.Length > 0) options.Y = rpoint.Points[0];
      if (rpoint.Points.Length > 1) options.X = rpoint.Points[1];
      if (rpoint.Points.Length > 2) options.Z = rpoint.Points[2];
    }
    /// <summary>
    /// Writes point options into a version 10 CgPoint, growing Points as needed so that each set
    /// coordinate has its slot.
    /// </summary>
    public static void UpdateFromTo(SurveyPointIo options, LandXML10.CgPoint rpoint)
    {
      // A named reference point is written only as pntRef, and the method returns before any other
      // field or coordinate is copied. A reference point without a name falls through to the full
      // copy.
      if (options.IsReferencePoint)
        if (!options.IsNull("Name"))
        {
          rpoint.pntRef = options.Name;
          return;
        }

      if (!options.IsNull("SurveyVerticalOrder"))
      {
        rpoint.surveyVerticalOrder = options.SurveyVerticalOrder;
      }
      if (!options.IsNull("SurveyHorizontalOrder"))
      {
        rpoint.surveyHorizontalOrder = options.SurveyHorizontalOrder;
      }
      if (!options.IsNull("SurveyPointType"))
      {
        object obj = null;
        // The converter result is applied first; the sideshot check below may then override it.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.survPntType), options.SurveyPointType);
        if (obj != null)
        {
          rpoint.pntSurv = (LandXML10.survPntType)obj;
          rpoint.pntSurvSpecified = true;
        }
        // This check sets sideshot even when the converter returned null for that string, and it
        // takes precedence over any converted value.
        if (options.SurveyPointType == "sideshot")
        {
          rpoint.pntSurv = LandXML10.survPntType.sideshot;
          rpoint.pntSurvSpecified = true;
        }
      }
      if (!options.IsNull("SurveyOrder"))
      {
        rpoint.surveyOrder = options.SurveyOrder;
      }
      if (!options.IsNull("ZoneNumber"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.ZoneNumber);
        if (obj != null)
          rpoint.zoneNumber = (string)obj;
      }
      if (!options.IsNull("RoleType"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.surveyRoleType), options.RoleType);
        if (obj != null)
        {
          rpoint.role = (LandXML10.surveyRoleType)obj;
          rpoint.roleSpecified = true;
        }
      }
      if (!options.IsNull("TimeStamp"))
      {
        object obj = null;
        // The DateTime is stored as a string in timeStamp, and timeStampSpecified is set so the
        // value is written out.
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.TimeStamp);
        if (obj != null)
        {
          rpoint.timeStamp = (string)obj;
          rpoint.timeStampSpecified = true;
        }
      }
      if (!options.IsNull("DTMAttribute"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.DTMAttributeType), options.DTMAttribute);
        if (obj != null)
        {
          rpoint.DTMAttribute = (LandXML10.DTMAttributeType)obj;
          rpoint.DTMAttributeSpecified = true;
        }
      }
      if (!options.IsNull("State"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.stateType), options.State);
        if (obj != null)
        {
          rpoint.state = (LandXML10.stateType)obj;
          rpoint.stateSpecified = true;
        }
      }
      if (!options.IsNull("Code")) rpoint.code = options.Code;
      if (!options.IsNull("Description")) rpoint.desc = options.Description;
      if (!options.IsNull("Name")) rpoint.name = options.Name;
      if (!options.IsNull("OriginalObjectId")) rpoint.oID = options.OriginalObjectId;

      // Y goes to index 0. When the array already has that slot, it is modified in place, so
      // anything else holding the same array sees the change.
      if (!options.IsNull("Y"))
      {
        double[] Points = rpoint.Points;
        // An empty array is replaced by a new one-element array holding only Y.
        if (Points.Length < 1)
        {
          double[] newPoints = new double[1];
          Points.CopyTo(newPoints, 0);
          newPoints[0] = options.Y;
          rpoint.Points = newPoints;
        }
        else
          Points[0] = options.Y;
      }

      if (!options.IsNull("X"))
      {
        double[] Points = rpoint.Points;
        // The array grows to exactly two elements. For example, [y] becomes [y, x], and an empty
        // array becomes [0, x] because new double slots default to zero.
        if (Points.Length < 2)
        {
          double[] newPoints = new double[2];
          Points.CopyTo(newPoints, 0);
          newPoints[1] = options.X;
          rpoint.Points = newPoints;
        }
        else
          Points[1] = options.X;
      }

      if (!options.IsNull("Z"))
      {
        double[] Points = rpoint.Points;
        // For example, [y, x] becomes [y, x, z], and [y] becomes [y, 0, z]. The existing elements
        // are kept by CopyTo before Z is placed at index 2.
        if (Points.Length < 3)
        {
          double[] newPoints = new double[3];
          Points.CopyTo(newPoints, 0);
          newPoints[2] = options.Z;
          rpoint.Points = newPoints;
        }
        else
          Points[2] = options.Z;
      }

    }

    #endregion
    #region version 11
    /// <summary>
    /// Reads a version 11 CgPoint into point options. Beyond the version 10 fields it adds
    /// positional and local uncertainty, longitude, latitude and the determined timestamp. Survey
    /// point types, sideshot included, all go through the converter.
    /// </summary>
    public static void UpdateFromTo(LandXML11.CgPoint rpoint, SurveyPointIo options)
    {
      // Value-typed fields are copied only when their Specified flag shows they were present in
      // the source.
      if (rpoint.positionalUncertainitySpecified)
        options.PositionalUncertainity = rpoint.positionalUncertainity;
      if (rpoint.localUncertainitySpecified)
        options.LocalUncertainity = rpoint.localUncertainity;
      if (rpoint.surveyVerticalOrder != null)
        options.SurveyVerticalOrder = rpoint.surveyVerticalOrder;
      if (rpoint.surveyHorizontalOrder != null)
        options.SurveyHorizontalOrder = rpoint.surveyHorizontalOrder;
      object obj = null;
      if (rpoint.pntSurvSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.pntSurv);
        if (obj != null)
          options.SurveyPointType = (string)obj;
      }
      if (rpoint.surveyOrder != null)
        options.SurveyOrder = rpoint.surveyOrder;
      obj = null;
      // Read on every call because there is no Specified flag; a null conversion result keeps the
      // current ZoneNumber.
      obj = UnivTypeConverter.ConvertToType(typeof(Int16), rpoint.zoneNumber);
      if (obj != null)
        options.ZoneNumber = (Int16)obj;
      if (rpoint.longitudeSpecified)
        options.Longitude = rpoint.longitude;
      if (rpoint.latitudeSpecified)
        options.Latitude = rpoint.latitude;
      obj = null;
      if (rpoint.determinedTimeStampSpecified)
      {
        // The determined timestamp is converted from string to DateTime, the reverse of the
        // conversion in the version 11 writer.
        obj = UnivTypeConverter.ConvertToType(typeof(DateTime), rpoint.determinedTimeStamp);
        if (obj != null)
          options.DeterminedTimeStamp = (DateTime)obj;
      }
      obj = null;
      if (rpoint.roleSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.role);
        if (obj != null)
          options.RoleType = (string)obj;
      }
      obj = null;
      if (rpoint.timeStampSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(DateTime), rpoint.timeStamp);
        if (obj != null)
          options.TimeStamp = (DateTime)obj;
      }
      obj = null;
      if (rpoint.DTMAttributeSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.DTMAttribute);
        if (obj != null)
          options.DTMAttribute = (string)obj;
      }
      obj = null;
      if (rpoint.stateSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), rpoint.state);
        if (obj != null)
          options.State = (string)obj;
      }
      if (rpoint.code != null) options.Code = rpoint.code;
      if (rpoint.desc != null) options.Description = rpoint.desc;
      if (rpoint.name != null) options.Name = rpoint.name;
      if (rpoint.oID != null) options.OriginalObjectId = rpoint.oID;

      // Coordinates map as in the version 10 reader: index 0 is Y, 1 is X and 2 is Z, and a short
      // array leaves the remaining ones unchanged.
      if (rpoint.Points.Length > 0) options.Y = rpoint.Points[0];
      if (rpoint.Points.Length > 1) options.X = rpoint.Points[1];
      if (rpoint.Points.Length > 2) options.Z = rpoint.Points[2];
    }
    /// <summary>
    /// Writes point options into a version 11 CgPoint. It uses the same reference-point shortcut
    /// and Points growth as the version 10 writer, plus the fields that exist only in version 11.
    /// </summary>
    public static void UpdateFromTo(SurveyPointIo options, LandXML11.CgPoint rpoint)
    {
      // A named reference point is written only as pntRef and the method returns at once, so
      // uncertainty, position and the other fields are not written.
      if (options.IsReferencePoint)
        if (!options.IsNull("Name"))
        {
          rpoint.pntRef = options.Name;
          return;
        }
      // These doubles are copied directly, without conversion. Setting the Specified flag is what
      // makes them appear in the output.
      if (!options.IsNull("PositionalUncertainity"))
      {
        rpoint.positionalUncertainity = options.PositionalUncertainity;
        rpoint.positionalUncertainitySpecified = true;
      }
      if (!options.IsNull("LocalUncertainity"))
      {
        rpoint.localUncertainity = options.LocalUncertainity;
        rpoint.localUncertainitySpecified = true;
      }
      if (!options.IsNull("SurveyVerticalOrder"))
      {
        rpoint.surveyVerticalOrder = options.SurveyVerticalOrder;
      }
      if (!options.IsNull("SurveyHorizontalOrder"))
      {
        rpoint.surveyHorizontalOrder = options.SurveyHorizontalOrder;
      }
      if (!options.IsNull("SurveyPointType"))
      {
        object obj = null;
        // Unlike the version 10 writer, there is no explicit sideshot override, so the result
        // depends only on the converter.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.survPntType), options.SurveyPointType);
        if (obj != null)
        {
          rpoint.pntSurv = (LandXML11.survPntType)obj;
          rpoint.pntSurvSpecified = true;
        }
      }
      if (!options.IsNull("SurveyOrder"))
      {
        rpoint.surveyOrder = options.SurveyOrder;
      }
      if (!options.IsNull("ZoneNumber"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.ZoneNumber);
        if (obj != null)
          rpoint.zoneNumber = (string)obj;
      }
      if (!options.IsNull("Longitude"))
      {
        rpoint.longitude = options.Longitude;
        rpoint.longitudeSpecified = true;
      }
      if (!options.IsNull("Latitude"))
      {
        rpoint.latitude = options.Latitude;
        rpoint.latitudeSpecified = true;
      }
      if (!options.IsNull("DeterminedTimeStamp"))
      {
        object obj = null;
        // The DateTime is stored as a string, and determinedTimeStampSpecified is set only when
        // the conversion succeeds.
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.DeterminedTimeStamp);
        if (obj != null)
        {
          rpoint.determinedTimeStamp = (string)obj;
          rpoint.determinedTimeStampSpecified = true;
        }
      }
      if (!options.IsNull("RoleType"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.surveyRoleType), options.RoleType);
        if (obj != null)
        {
          rpoint.role = (LandXML11.surveyRoleType)obj;
          rpoint.roleSpecified = true;
        }
      }
      if (!options.IsNull("TimeStamp"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(string), options.TimeStamp);
        if (obj != null)
        {
          rpoint.timeStamp = (string)obj;
          rpoint.timeStampSpecified = true;
        }
      }
      if (!options.IsNull("DTMAttribute"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.DTMAttributeType), options.DTMAttribute);
        if (obj != null)
        {
          rpoint.DTMAttribute = (LandXML11.DTMAttributeType)obj;
          rpoint.DTMAttributeSpecified = true;
        }
      }
      if (!options.IsNull("State"))
      {
        object obj = null;
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.stateType), options.State);
        if (obj != null)
        {
          rpoint.state = (LandXML11.stateType)obj;
          rpoint.stateSpecified = true;
        }
      }
      if (!options.IsNull("Code")) rpoint.code = options.Code;
      if (!options.IsNull("Description")) rpoint.desc = options.Description;
      if (!options.IsNull("Name")) rpoint.name = options.Name;
      if (!options.IsNull("OriginalObjectId")) rpoint.oID = options.OriginalObjectId;

      // Y goes to index 0. An empty array is replaced by a one-element array; otherwise the
      // existing array is changed in place.
      if (!options.IsNull("Y"))
      {
        double[] Points = rpoint.Points;
        if (Points.Length < 1)
        {
          double[] newPoints = new double[1];
          Points.CopyTo(newPoints, 0);
          newPoints[0] = options.Y;
          rpoint.Points = newPoints;
        }
        else
          Points[0] = options.Y;
      }

      // The array grows to two elements if needed, keeping any existing Y. For example, [y]
      // becomes [y, x].
      if (!options.IsNull("X"))
      {
        double[] Points = rpoint.Points;
        if (Points.Length < 2)
        {
          double[] newPoints = new double[2];
          Points.CopyTo(newPoints, 0);
          newPoints[1] = options.X;
          rpoint.Points = newPoints;
        }
        else
          Points[1] = options.X;
      }

      // The array grows to three elements if needed, so [y, x] becomes [y, x, z], and any missing
      // earlier slots stay zero.
      if (!options.IsNull("Z"))
      {
        double[] Points = rpoint.Points;
        if (Points.Length < 3)
        {
          double[] newPoints = new double[3];
          Points.CopyTo(newPoints, 0);
          newPoints[2] = options.Z;
          rpoint.Points = newPoints;
        }
        else
          Points[2] = options.Z;
      }
    }
    #endregion
    #endregion



  }
}
