namespace Autodesk.Spatial.Studio.StylePreview
{
    //This class will provide the user with a preview of the style that they have chosen.
    public class StylePreview
    {
        /// <summary>
        /// Holds no state; the constructor does nothing.
        /// </summary>
        public StylePreview()
        {

        }
    }
}
