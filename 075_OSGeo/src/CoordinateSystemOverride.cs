/// <summary>
/// A single coordinate system override for bulk copy.
/// </summary>
public class CoordinateSystemOverride
{
    /// <summary>
    /// Both fields start null because the parameterless constructor sets nothing; callers fill Name
    /// and CoordinateSystem through the setters, which store any value unchecked.
    /// </summary>
    private string name;
    private string coordinateSystem;

    public CoordinateSystemOverride()
    {
    }

    public string Name
    {
        get
        {
            return name;
        }
        set
        {
            name = value;
        }
    }

    public string CoordinateSystem
    {
        get
        {
            return coordinateSystem;
        }
        set
        {
            coordinateSystem = value;
        }
    }
}
