#pragma warning disable 1591

namespace Autodesk.Gis.Map.Survey {
    
    
    public partial class SurveyDB : global::System.Data.DataSet {
        /// <summary>
        /// Each delegate carries this attribute naming the typed DataSet generator, which marks it
        /// as tool-produced code.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void FieldNoteRowChangeEventHandler(object sender, FieldNoteRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void GPSAntennaDetailsRowChangeEventHandler(object sender, GPSAntennaDetailsRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void GPSReceiverDetailsRowChangeEventHandler(object sender, GPSReceiverDetailsRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void InstrumentDetailsRowChangeEventHandler(object sender, InstrumentDetailsRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void PointGroupListRowChangeEventHandler(object sender, PointGroupListRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void PointGroupRowChangeEventHandler(object sender, PointGroupRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void ProjectRowChangeEventHandler(object sender, ProjectRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void SurveyPointRowChangeEventHandler(object sender, SurveyPointRowChangeEvent e);
        
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void SurveyRowChangeEventHandler(object sender, SurveyRowChangeEvent e);
        
        /// <summary>
        /// Handlers attached through this delegate receive UnitsRowChangeEvent, so they are bound
        /// to changes in the Units table only.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")]
        public delegate void UnitsRowChangeEventHandler(object sender, UnitsRowChangeEvent e);
    }
}

#pragma warning restore 1591
