using System;
using System.Text;
using Autodesk.Gis.Map.GISApplication;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// This base class wraps an object built by import or export. The derived class supplies the
    /// real object and its save, and the base class runs conversions before saving.
    /// </summary>
    public abstract class SurveyIoObject : ISurveyIoObject
    {
        #region Constructors

        /// <summary>
        /// This constructor is called by derived classes to create underlined #Autodesk.Gis.Map.Survey.Survey
        /// object.
        /// </summary>
        /// <param name="type">Type of survey object.</param> 
        public SurveyIoObject(SurveyObjectType type)
        {
            this.type = type;
        }

        /// <summary>
        /// The method is called by derived classes to create underlined #Autodesk.Gis.Map.Survey.Survey
        /// object.
        /// </summary>
        /// <param name="type">Type of survey object.</param> 
        /// <param name="readOnly">
        /// Indicates the state of access to the editor properties (the annotation object doesn't have write 
        /// properties).
        /// </param> 
        public SurveyIoObject(SurveyObjectType type, bool readOnly)
        {
            this.type = type;
            this.readOnly = readOnly;
        }

        #endregion

        #region Methods

        void Autodesk.Gis.Map.Survey.ImportExport.ISurveyIoObject.AddObject(string name, object value)
        {
            Type t = ((Autodesk.Gis.Map.Survey.ImportExport.ISurveyIoObject)this).SurveyObject.GetType();
            // The member is invoked as a method on the wrapped object's runtime type. A missing or
            // non-matching method named name makes InvokeMember throw.
            t.InvokeMember(name, System.Reflection.BindingFlags.InvokeMethod, null,
                ((Autodesk.Gis.Map.Survey.ImportExport.ISurveyIoObject)this).SurveyObject, new object[] { value });
        }

        object ISurveyIoObject.SurveyObject
        {
            get
            {
                return SurveyObject;
            }
        }

        SurveyObjectType ISurveyIoObject.SurveyObjectType
        {
            get
            {
                return type;
            }
        }

        bool ISurveyIoObject.ObjectCommited
        {
            get
            {
                return objectCommited;
            }
            set
            {
                objectCommited = value;
            }
        }

        void ISurveyIoObject.Save()
        {
            // Conversions run first, so the values that get saved are the converted ones.
            ApplyConversions();
            Save();
        }

        protected void CheckReadOnly()
        {
            if (readOnly)
            {
                throw new Exception(Resources.LocalizedStrings.GetString("ExcReadOnlyProperty"));
            }
        }

        /// <summary>
        /// Sets err to InvalidIoOperation when the object is read-only, for callers that throw themselves.
        /// </summary>
        protected void CheckReadOnly(ref SurveyErrorCode err)
        {
            if (readOnly)
            {
                err = SurveyErrorCode.InvalidIoOperation;
            }
        }

        #endregion

        #region Properties

        protected bool ReadOnlyState
        {
            get
            {
                return readOnly;
            }
        }

        protected abstract object SurveyObject { get; }

        public SurveyObjectType SurveyObjectType
        {
            get
            {
                return type;
            }
        }

        #endregion

        #region Helpers 
        public abstract bool IsNull(string propName);
        public abstract void SetNull(string name);

        protected abstract void Save();

        #endregion

        protected virtual void ApplyConversions()
        {
        }

        #region Private Data
        
        private SurveyObjectType type;
        private bool objectCommited;
        /// <summary>
        /// The default is read-only, so objects built without the readOnly argument fail
        /// CheckReadOnly.
        /// </summary>
        private bool readOnly = true;
        #endregion
    }
}
