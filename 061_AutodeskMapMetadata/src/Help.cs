/*
 * Declares the callback signature used to request context help by an ID string.
 */
namespace Autodesk.Map.Metadata
{
    public delegate void HelpHandler(string contextHelpID);
}
