/*
 * Keeps SurveyFieldNote items in order by passing each typed call on to the untyped List inherited
 * from CollectionBase; the typed parameters let only field notes in, so the indexer can cast what
 * it reads back.
 */
using System;
using System.Collections;

using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Utilities;

using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// A collection of field notes that are used by SurveyEntity and SurveyPoint.
    /// </summary>
    public class SurveyFieldNoteCollection : System.Collections.CollectionBase
    {
        public SurveyFieldNoteCollection()
        {
        }

        public int Add(SurveyFieldNote item)
        {
            // Returns the zero-based position the note was stored at, which is the count before
            // the add.
            return List.Add(item);
        }

        public void Insert(int index, SurveyFieldNote item)
        {
            List.Insert(index, item);
        }

        public void Remove(SurveyFieldNote item)
        {

            // Through CollectionBase, removing a note that is not in the collection throws an
            // ArgumentException.
            List.Remove(item);
        }

        public bool Contains(SurveyFieldNote item)
        {
            return List.Contains(item); ;
        }

        public int IndexOf(SurveyFieldNote item)
        {
            // Gives -1 when the note is not in the collection.
            return List.IndexOf(item);
        }

        public void CopyTo(SurveyFieldNote[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public SurveyFieldNote this[int index]
        {
            get
            {
                return (SurveyFieldNote)List[index];
            }

            set
            {
                List[index] = value;
            }
        }
    }
}
