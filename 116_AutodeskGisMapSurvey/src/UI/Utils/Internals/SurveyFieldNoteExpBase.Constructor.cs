namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    public partial class SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Holds the survey's field notes (the array itself, not a copy) for the NoteN
        /// properties of the derived wrappers.
        /// </summary>
        public SurveyFieldNoteExpBase(SurveyFieldNoteExp[] objToExpColl)
        {
            this.objToExpColl = objToExpColl;
        }
    }
}
