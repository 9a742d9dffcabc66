/*
 * Tag payload for survey tree nodes: the wrapped survey object, its SurveyObjectType and whether
 * the node stands for points. SvTreeNodeComparer reads all three when ordering nodes.
 */
using Autodesk.Gis.Map.Survey.ImportExport;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  internal class SurveyTreeElement
  {
    #region Private members

    private bool isPointsElement;
    private object baseObject;
    private SurveyObjectType type;

    #endregion Private members

    /// <summary>
    /// Leaves isPointsElement at its default of false, so the comparer looks up this node's name
    /// instead of treating it as nameless.
    /// </summary>
    public SurveyTreeElement(object baseObject, SurveyObjectType type)
    {
      this.baseObject = baseObject;
      this.type = type;
    }

    public SurveyTreeElement(object baseObject, SurveyObjectType type, bool isPointsElement)
    {
      this.baseObject = baseObject;
      this.type  = type;
      this.isPointsElement = isPointsElement;
    }

    #region Public properties

    public bool IsPointsElement
    {
      get { return isPointsElement; }
      set { isPointsElement = value; }
    }

    public object BaseObject
    {
      get { return baseObject; }
      set { baseObject = value; }
    }

    public SurveyObjectType Type
    {
      get { return type; }
      set { type = value; }
    }

    #endregion Public properties
  }
}
