using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// The wrapper SurveyExp picks for a survey with 46 field notes: the 45 notes of
    /// SurveyFieldNoteExpBase45 and Note46 (index 45, order 45).
    /// </summary>
    internal class SurveyFieldNoteExpBase46 : SurveyFieldNoteExpBase45
    {
        public SurveyFieldNoteExpBase46(SurveyFieldNoteExp[] items) : base(items) { }

        [PropertyOrder(45), GlobalizedDescription("SurveyFieldNoteDesc"), Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note46
        {
            get
            {
                SurveyFieldNoteExp value = this[45];
                return value != null ? value.Note : null;
            }
            set { SurveyFieldNoteExp item = this[45]; if (item != null) item.Note = value; }
        }
    }
}
