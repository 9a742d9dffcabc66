namespace Autodesk.AutoCAD.Customization
{
    public partial class SeparatorComboBox
    {
        /// <summary>The box draws its own items (lines between the separated ones); it starts without separators.</summary>
        private void InitializeComponent()
        {
            this.m_separators = new System.Collections.ArrayList();
            this.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.DrawItem += this.JeremyDrawItem;
            this.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        }
    }
}
