/*
 * Wraps a survey field note for import and export: the constructor takes an untyped object and
 * keeps it only if it is a SurveyFieldNote, and every member then forwards to that note. Reads
 * pass straight through. SetNull and the Note setter run the base class's read-only check first,
 * so an exception from that check leaves the note unchanged.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// SurveyFieldNoteIo
    /// </summary>
    public sealed class SurveyFieldNoteIo : SurveyIoObject
    {
        /// <summary>
        /// Set once by a constructor and never null afterwards, which is why the members below use
        /// it without checks.
        /// </summary>
        private SurveyFieldNote objBaseIo = null;
        /// <summary>
        /// SurveyFieldNoteIO constructor
        /// </summary>
        public SurveyFieldNoteIo(object baseObject) : base(SurveyObjectType.Note)
        {
            // The as cast gives null both for a null argument and for an object of another type,
            // so both cases reach the same exception.
            objBaseIo = baseObject as SurveyFieldNote;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        /// <summary>
        /// SurveyFieldNoteIo
        /// </summary>
        public SurveyFieldNoteIo(object baseObject, bool readOnly) : base(SurveyObjectType.Note, readOnly)
        {
            objBaseIo = baseObject as SurveyFieldNote;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        /// <summary>
        /// SurveyObject
        /// </summary>
        protected override object SurveyObject
        {
            get
            {
                return objBaseIo;
            }

        }
        /// <summary>
        /// Save
        /// </summary>
        protected override void Save()
        {
            objBaseIo.Save();
        }
        /// <summary>
        /// IsNull
        /// </summary>
        public override bool IsNull(string propertyName)
        {
            return objBaseIo.IsNull(propertyName);
        }
        /// <summary>
        /// SetNull
        /// </summary>
        public override void SetNull(string propertyName)
        {
            CheckReadOnly();
            objBaseIo.SetNull(propertyName);
        }
        /// <summary>
        /// Note
        /// </summary>
        public string Note
        {
            get
            {
                return objBaseIo.Note;
            }
            set
            {
                CheckReadOnly();
                objBaseIo.Note = value;
            }
        }
    }
}
