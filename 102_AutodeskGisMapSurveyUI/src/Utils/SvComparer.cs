/*
 * Comparers that sort survey projects, point groups, surveys and tree nodes by name with
 * culture-sensitive string comparison, treating a null name as an empty string so it sorts first.
 * The tree node comparer reads names by reflection from each node's SurveyTreeElement tag and also
 * places field book nodes after nodes of other types.
 */
using System;
using System.Collections.Generic;
using Autodesk.Gis.Map.Survey.ImportExport;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  internal class SvProjectComparer : IComparer<SurveyProject>
  {
    #region IComparer<SurveyProject> Members

    public int Compare(SurveyProject pr1, SurveyProject pr2)
    {
      string prName1 = pr1.IsNull("Name") ? string.Empty : pr1.Name;
      string prName2 = pr2.IsNull("Name") ? string.Empty : pr2.Name;

      return prName1.CompareTo(prName2);
    }

    #endregion IComparer<SurveyProject> Members
  }

  internal class SvPointGroupComparer : IComparer<SurveyPointGroup>
  {
    #region IComparer<SurveyPointGroup> Members

    public int Compare(SurveyPointGroup gr1, SurveyPointGroup gr2)
    {
      string prName1 = gr1.IsNull("Name") ? string.Empty : gr1.Name;
      string prName2 = gr2.IsNull("Name") ? string.Empty : gr2.Name;

      return prName1.CompareTo(prName2);
    }

    #endregion IComparer<SurveyPointGroup> Members
  }

  internal class SvSurveyComparer : IComparer<Survey>
  {
    #region IComparer<Survey> Members

    public int Compare(Survey sv1, Survey sv2)
    {
      string prName1 = sv1.IsNull("Name") ? string.Empty : sv1.Name;
      string prName2 = sv2.IsNull("Name") ? string.Empty : sv2.Name;

      return prName1.CompareTo(prName2);
    }

    #endregion IComparer<Survey> Members
  }

  internal class SvTreeNodeComparer : IComparer<Autodesk.Gis.Map.Survey.UI.Controls.CheckTreeNode>
  {
    #region IComparer<CheckTreeNode> Members

    public int Compare(Autodesk.Gis.Map.Survey.UI.Controls.CheckTreeNode node1, Autodesk.Gis.Map.Survey.UI.Controls.CheckTreeNode node2)
    {
      // Each node's Tag is expected to hold a SurveyTreeElement, because the name lookups below
      // read its members directly.
      SurveyTreeElement element1 = node1.Tag as SurveyTreeElement;
      SurveyTreeElement element2 = node2.Tag as SurveyTreeElement;

      string name1 = string.Empty;
      string name2 = string.Empty;

      // BaseObject is untyped, so the name is read by reflection: an IsNull method must exist and
      // return false for "Name", and get_Name must return a value other than null or DBNull.
      // Otherwise, and for points elements, the name stays empty.
      if (element1.BaseObject != null && !element1.IsPointsElement)
      {
        Type elementType = element1.BaseObject.GetType();
        System.Reflection.MethodInfo isNullMethod = elementType.GetMethod("IsNull");
        if (isNullMethod != null)
        {
          if (!(bool)isNullMethod.Invoke(element1.BaseObject, new object[] {"Name"}))
          {
            System.Reflection.MethodInfo getNameMethod = elementType.GetMethod("get_Name");
            object nameProp = getNameMethod == null ? null : getNameMethod.Invoke(element1.BaseObject, null);
            if (nameProp != null && nameProp != DBNull.Value)
              name1 = nameProp.ToString();
          }
        }
      }

      if (element2.BaseObject != null && !element2.IsPointsElement)
      {
        Type elementType = element2.BaseObject.GetType();
        System.Reflection.MethodInfo isNullMethod = elementType.GetMethod("IsNull");
        if (isNullMethod != null)
        {
          if (!(bool)isNullMethod.Invoke(element2.BaseObject, new object[] { "Name" }))
          {
            System.Reflection.MethodInfo getNameMethod = elementType.GetMethod("get_Name");
            object nameProp = getNameMethod == null ? null : getNameMethod.Invoke(element2.BaseObject, null);
            if (nameProp != null && nameProp != DBNull.Value)
              name2 = nameProp.ToString();
          }
        }
      }

      // Type decides the order only when exactly one node is a field book, which then sorts after
      // the other; for example, a field book against a survey returns 1. Nodes of the same type,
      // or of two different non-field-book types, fall through to name order.
      if (element1.Type != element2.Type)
      {
        if (element1.Type == SurveyObjectType.FieldBook || element2.Type == SurveyObjectType.FieldBook)
        {
          if (element1.Type == SurveyObjectType.FieldBook)
            return 1;
          else if (element2.Type == SurveyObjectType.FieldBook)
            return -1;
        }
      }

      return name1.CompareTo(name2);
    }

    #endregion IComparer<CheckTreeNode> Members
  }
}
