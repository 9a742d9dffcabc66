/*
 * Adapts a survey point group for import and export by wrapping a DG.SurveyPointGroup behind the
 * SurveyIoObject base class. The constructors accept any object and throw a localized exception
 * unless it is that group type, so every later member can use the wrapped object directly. Each
 * getter reads straight from the wrapped group, while each setter and SetNull first call
 * CheckReadOnly and only then write through. Save and SurveyObject hand the wrapped group to the
 * base class.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey.Resources;
using DG=Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey.ImportExport
{    
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    public sealed class SurveyPointGroupIo : SurveyIoObject
    {
        /// <summary>
        /// The wrapped group is set only in the constructors and is never null afterwards, because
        /// both constructors throw instead.
        /// </summary>
        DG.SurveyPointGroup objBaseIo;

        #region Constructors

        public SurveyPointGroupIo(object a)
            : base(SurveyObjectType.SurveyPointGroup)
        {
            // The as cast gives null both for a null argument and for any other type, so both
            // cases reach the exception below rather than an invalid cast.
            objBaseIo = a as DG.SurveyPointGroup;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }

        /// <summary>
        /// This does the same as the single-argument constructor, except that b is passed unchanged
        /// to the base constructor.
        /// </summary>
        public SurveyPointGroupIo(object a, bool b)
            : base(SurveyObjectType.SurveyPointGroup, b)
        {
            objBaseIo = a as DG.SurveyPointGroup;
            if (objBaseIo == null)
            {
                throw new System.Exception(LocalizedStrings.GetString("dlInvalidBaseObject"));
            }
        }
        #endregion

        #region Base object

        protected override object SurveyObject
        {
            get { return (object)this.objBaseIo; }
        }
        /// <summary>
        /// Persisting is left entirely to the wrapped group.
        /// </summary>
        protected override void Save()
        {
            this.objBaseIo.Save();
        }
        #endregion

        #region functions

        /// <summary>
        /// Reading the null state skips CheckReadOnly, unlike SetNull.
        /// </summary>
        public override bool IsNull(string name)
        {
            return this.objBaseIo.IsNull(name);
        }

        public override void SetNull(string name)
        {
            // The check runs before the write, so if it throws, the wrapped field is left
            // unchanged.
            CheckReadOnly();
            this.objBaseIo.SetNull(name);
        }


        #endregion

        #region Properties

        /// <summary>
        /// Gets or Sets the ZoneNumber of the SurveyPointGroup.
        /// </summary>
        public short ZoneNumber
        {
            // The short value passes through without conversion in either direction.
            get { return objBaseIo.ZoneNumber; }
            set
            {
                CheckReadOnly();
                objBaseIo.ZoneNumber = value;
            }
        }

        /// <summary>
        /// Gets or Sets the State of the SurveyPointGroup.
        /// </summary>
        public string State
        {
            get { return objBaseIo.State; }
            set
            {
                CheckReadOnly();
                objBaseIo.State = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Name of the SurveyPointGroup.
        /// </summary>
        public string Name
        {
            get { return objBaseIo.Name; }
            set
            {
                CheckReadOnly();
                objBaseIo.Name = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Description of the SurveyPointGroup.
        /// </summary>
        public string Description
        {
            get { return objBaseIo.Description; }
            set
            {
                CheckReadOnly();
                objBaseIo.Description = value;
            }
        }

        /// <summary>
        /// Gets or Sets the DTMAttribute of the SurveyPointGroup.
        /// </summary>
        public string DTMAttribute
        {
            get { return objBaseIo.DTMAttribute; }
            set
            {
                CheckReadOnly();
                objBaseIo.DTMAttribute = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Code of the SurveyPointGroup.
        /// </summary>
        public string Code
        {
            // As in every setter here, the check comes before the assignment; if it were removed,
            // writes would bypass the base class check.
            get { return objBaseIo.Code; }
            set
            {
                CheckReadOnly();
                objBaseIo.Code = value;
            }
        }
        #endregion

    }
}
