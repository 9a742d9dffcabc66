/*
 * Strongly typed list of SurveyGPSReceiverDetails on top of CollectionBase, whose inner List runs
 * the base validation on every change.
 */
namespace Autodesk.Gis.Map.Survey
{
    using System;
    using System.Collections;

    public class SurveyGPSReceiverDetailsCollection : System.Collections.CollectionBase
    {
        public SurveyGPSReceiverDetailsCollection() : base()
        {
        }

        public int Add(SurveyGPSReceiverDetails item)
        {
            // Returns the new item's index; a null item throws ArgumentNullException from the base
            // validation.
            return this.List.Add(item);
        }

        public void Insert(int index, SurveyGPSReceiverDetails item)
        {
            this.List.Insert(index, item);
        }

        public void Remove(SurveyGPSReceiverDetails item)
        {
            // Throws ArgumentException when the item is not in the list.
            this.List.Remove(item);
        }

        public bool Contains(SurveyGPSReceiverDetails item)
        {
            // Contains and IndexOf compare items with Equals.
            return this.List.Contains(item);
        }

        public int IndexOf(SurveyGPSReceiverDetails item)
        {
            return this.List.IndexOf(item);
        }

        public void CopyTo(SurveyGPSReceiverDetails[] array, int index)
        {
            this.List.CopyTo(array, index);
        }

        public SurveyGPSReceiverDetails this[int index]
        {
            get
            {
                return (SurveyGPSReceiverDetails)this.List[index];
            }
            set
            {
                this.List[index] = value;
            }
        }
    }
}
