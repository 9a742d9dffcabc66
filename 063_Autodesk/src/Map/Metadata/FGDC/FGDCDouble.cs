/*
 * Wraps one double in a settable Content property, which the parameterless constructor leaves at
 * zero.
 */
namespace Autodesk.Map.Metadata.FGDC
{
  public class FGDCDouble
  {
    #region Fields
    private double m_Content;
    #endregion
    #region Contructor
    public FGDCDouble()
    {
    }

    public FGDCDouble(double content)
    {
      m_Content = content;
    }
    #endregion

    #region Public methods
    public double Content
    {
      get
      {
        return m_Content;
      }
      set
      {
        m_Content = value;
      }
    }
    #endregion
  }
}
