/// <summary>
/// WebCtrlPositionFinder
///</summary>
/// <remarks>
/// Eigenschaft is auto-generated. To modify move generated code to partial class. 
///</remarks>
public partial class WebCtrlPositionFinder {
    
    /// <summary>
    /// lblDocument-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.Label lblDocument;
    
    /// <summary>
    /// ListDocument-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.DropDownList ListDocument;
    
    /// <summary>
    /// lblQuery-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.Label lblQuery;
    
    /// <summary>
    /// ListQuery-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.DropDownList ListQuery;
    
    /// <summary>
    /// PanelQuery-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.Panel PanelQuery;
    
    /// <summary>
    /// PlaceHolderCtrlEntry-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.PlaceHolder PlaceHolderCtrlEntry;
    
    /// <summary>
    /// lblWait-Steuerelement.
    ///</summary>
    /// <remarks>
    /// Automatisch generiertes Feld. 
    /// Zum Ändern Eigenschaft in Designer-Datei in partial-Klasse verschieben
    ///</remarks>
    protected global::System.Web.UI.WebControls.Label lblWait;
}
