using System;
using System.Collections.Generic;
using OSGeo.FDO.Commands.Data;
using OSGeo.FDO.Expression;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using Renritor.Map.MapServices.ModificationService;
using Renritor.Map.MapServices.QueryService;

namespace Renritor.Map.Gws
{
    //Class to encapsule styling logic related to MText entities
    internal partial class MTextStyler : IDisposable
    {
        //Associates styles with attached services
        private GwsInterface _serviceRegistry;
        //Transaction context for the current edit operation
        private GwsTransactionContext _transactionContext;        

        //Current scale ratio of the drawing
        private double _currentScaleRatio;
        //Dots (pixels) per inch of the document window
        private double _dpi;
        //Conversion factor from meters to drawing units
        private double _currentMetersToDrawingUnitsConvFactor;

        //Working document and its native representation
        private Document _document;
        private unsafe NativeDocument* _nativeDocument;

        //Working database and its native representation
        private Database _database;
        private unsafe NativeDatabase* _nativeDatabase;

        /// <summary>
        /// Key = textstyle, Value = Autocad TextStyleTableRecord representing the textstyle
        /// </summary>
        private IDictionary<string, TextStyleTableRecord> _textStyleMappings;

        /// <summary>
        /// Associates MDF alignment pairs to the AttachmentPoint they represent
        /// </summary>
        private IDictionary<string, AttachmentResolver> _attPointAttributeMappings;

        /// <summary>
        /// Associates the AllianceAlignments to the AttachmentPoints
        /// </summary>
        private IDictionary<string, AttachmentPoint> _allianceAlignmentMappings;

        //Cleanup resources
        private void Cleanup()
        {
            //Clear map
            if(null != _textStyleMappings)
                _textStyleMappings.Clear();
            
            //Dispose of associated services
            if(null != _serviceRegistry)
                _serviceRegistry.Dispose();
        }

        /// <summary>
        /// Style an MText entity
        /// </summary>
        /// <param name="featureInfo"></param>
        /// <param name="entity"></param>
        public void StyleEntity(GwsFeatureInfo featureInfo, Entity entity)
        {
            //Validate entity
            if (typeof(MText) == entity.GetType())
            {
                //This is an MText entity, style it
                StyleEntity(featureInfo, (MText)entity);
            }
        }

        /// <summary>
        /// Calculate a width value assuring that it is greater than 0
        /// </summary>
        /// <param name="preferedWidth"></param>
        /// <param name="optionalWidth"></param>
        /// <returns></returns>
        private double CalculateWidth(double preferedWidth, double optionalWidth)
        {
            // Only NaN or an infinity falls back to optionalWidth; any finite preferedWidth is
            // returned as given. Example: (NaN, 2.5) gives 2.5 and (4.0, 2.5) gives 4.0.
            double width = (double.IsNaN(preferedWidth) || double.IsInfinity(preferedWidth)) ? optionalWidth : preferedWidth;
            return width;
        }

        //Initialize styler
        private unsafe void Init(GwsTransactionContext transactionContext, GwsModificationService activeModificationService)
        {
            // Each Init builds fresh maps. Cleanup later clears only the text style map, not the
            // two alignment maps.
            _textStyleMappings = new Dictionary<string, TextStyleTableRecord>();
            _attPointAttributeMappings = new Dictionary<string, AttachmentResolver>();
            _allianceAlignmentMappings = new Dictionary<string, AttachmentPoint>();

            //We need this to calculate scale
            _document = activeModificationService.WorkingDocument;
            // The native pointers are views of the same objects as _document and _database. This
            // class reads them but never frees them.
            IntPtr docPtr = _document.UnmanagedObject;
            _nativeDocument = (NativeDocument*)docPtr.ToPointer();
            _database = _document.Database;
            IntPtr thisDbPtr = _database.UnmanagedObject;
            _nativeDatabase = (NativeDatabase*)thisDbPtr.ToPointer();

            //Extract necessary UI handles
            IntPtr docHandle = _document.Window.Handle;

            //Get the dots (pixels) per inch of this device context
            _dpi = MapTextHelper.GetDpi(docHandle);

            //Calculate current scale ratio
            _currentScaleRatio = NativeMethods.GetScaleRatio(_nativeDatabase, 0.0, -1);

            // The scale ratio must be read after _nativeDatabase is set, because GetScaleRatio
            // reads through that pointer.
            if (double.IsInfinity(_currentScaleRatio))
            {
                if (double.IsNegativeInfinity(_currentScaleRatio))
                    _currentScaleRatio = 0.0;
                else if(double.IsPositiveInfinity(_currentScaleRatio))
                    _currentScaleRatio = double.MaxValue;
            }

            //Get scale factor for Meters to CurrentUnits 
            _currentMetersToDrawingUnitsConvFactor = MapTextHelper.GetCurrentMetersPerUnit(_nativeDatabase);

            //Get rest of services
            _serviceRegistry = new GwsInterface(_database, false);
            // The context is stored but not owned: Cleanup disposes only the service registry, so
            // the caller must still commit or abort. It is null when the styler is built with the
            // single-argument constructor.
            _transactionContext = transactionContext;
        }

        /// <summary>
        /// Construct MText styler
        /// </summary>
        /// <param name="transactionContext">Currently running transaction context</param>
        /// <param name="activeModificationService">ModificationService associated with the specific datastore</param>
        public MTextStyler(GwsTransactionContext transactionContext, GwsModificationService activeModificationService)
        {
            Init(transactionContext, activeModificationService);
        }

        /// <summary>
        /// Construct MText styler
        /// </summary>
        /// <param name="activeModificationService">ModificationService associated with the specific datastore</param>
        public MTextStyler(GwsModificationService activeModificationService)
        {
            // With no transaction context, _transactionContext stays null, so any use of it must
            // allow for that.
            Init(null, activeModificationService);
        }

        protected virtual void Dispose(bool isExplicit)
        {
            // Cleanup runs only on explicit disposal. The non-explicit path releases nothing.
            if (isExplicit)
                Cleanup();
        }

        public void Dispose()
        {
            Dispose(true);

            GC.SuppressFinalize(this);
        }
        
        ///Nested class to encapsulate MDF text alignments and their associations with the equivelant AutoCAD AttachmentPoint
        private class AttachmentResolver
        {
            /// <summary>
            /// A null alignment here means it is not fixed. It is then looked up again from each
            /// feature's attributes.
            /// </summary>
            private string _vAlignment;
            private string _hAlignment;
            /// <summary>
            /// Pass a non-null value to fix that alignment for every feature; pass null to read it
            /// per feature.
            /// </summary>
            public AttachmentResolver(string mdfHAlignment, string mdfVAlignment)
            {
                _hAlignment = mdfHAlignment;
                _vAlignment = mdfVAlignment;
            }

            public AttachmentPoint CreateForFeature(GwsAutoCadFeatureInfo quadatorFeatureInfo)
            {
                GwsAttribute attribute = null;

                string vAlignment = null, hAlignment = null;
                if (null == _hAlignment)
                {
                    // If the feature has no HORIZONTAL_ALIGNMENT attribute, the alignment falls
                    // back to Center.
                    attribute = quadatorFeatureInfo.FindAttribute("HORIZONTAL_ALIGNMENT");
                    // The true flag selects horizontal conversion; the vertical lookup below
                    // passes false.
                    hAlignment = (null == attribute) ? "Center" : MapTextHelper.ConvertToMdfAlignment(attribute.DataValue, true);
                }
                else
                {
                    hAlignment = _hAlignment;
                }

                if (null == _vAlignment)
                {
                    // If the feature has no VERTICAL_ALIGNMENT attribute, the alignment falls back
                    // to Halfline.
                    attribute = quadatorFeatureInfo.FindAttribute("VERTICAL_ALIGNMENT");
                    vAlignment = (null == attribute) ? "Halfline" : MapTextHelper.ConvertToMdfAlignment(attribute.DataValue, false);
                }
                else
                {
                    vAlignment = _vAlignment;
                }

                // Each feature missing both attributes resolves from the pair Center and Halfline.
                AttachmentPoint attPoint = MapTextHelper.MapMdfAlignment(hAlignment, vAlignment);
                return attPoint;
            }
        }
    }
}
