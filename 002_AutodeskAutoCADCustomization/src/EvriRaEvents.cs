/*
 * Declares event handler delegate types that each take a sender and a dedicated EventArgs type for
 * one kind of change, such as an updated image or a renamed menu group, toolbar, macro or
 * shortcut.
 */
namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// IImageContainer.ImageUpdated is declared with this delegate type.
	/// </summary>
	public delegate void ImageUpdatedEventHandler(object sender, ImageUpdatedEventArgs e);
	public delegate void MenuGroupNameChangedEventHandler(object sender, MenuGroupNameChangedEventArgs e);
	public delegate void ToolbarNameChangedEventHandler(object sender, ToolbarNameChangedEventArgs e);
    public delegate void ToolPanelNameChangedEventHandler(object sender, ToolPanelNameChangedEventArgs e);
	public delegate void DoubleClickDxfNameChangedEventHandler(object sender, DoubleClickDxfNameChangedEventArgs e);
	public delegate void ShortcutKeyChangedEventHandler(object sender, ShortcutKeyChangedEventArgs e);
	public delegate void MacroNameChangedEventHandler(object sender, MacroNameChangedEventArgs e);
	public delegate void MacroUIDChangedEventHandler(object sender, MacroUIDChangedEventArgs e);
	public delegate void WSToolbarChangedEventHandler(object sender, WSToolbarChangedEventArgs e);
	public delegate void WSQuickAccessToolbarChangedEventHandler(object sender, WSQuickAccessToolbarChangedEventArgs e);
}
