using System;

using Renritor.Data.UnitSupport;
using Renritor.Display.DisplayModelManagement;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    using Exception = System.Exception;

    /// <summary>
    /// This is a process error. It is not related to the viewport runtime errors.
    /// </summary>
    public class PlotLayoutNotFoundException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the PlotLayoutNotFoundException class
        /// </summary>
        public PlotLayoutNotFoundException(String message) : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotLayoutNotFoundException class
        /// </summary>
        public PlotLayoutNotFoundException()
        {
        }
    }

    /// <summary>
    /// This derives from PlotRuntimeException rather than PlotProcessException, so process handlers
    /// do not catch it.
    /// </summary>
    public class PlotViewportNotChangeableException : PlotRuntimeException
    {
        /// <summary>
        /// Creates a new instance of the PlotViewportNotChangeableException class
        /// </summary>
        public PlotViewportNotChangeableException(String message)
            : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotViewportNotChangeableException class
        /// </summary>
        public PlotViewportNotChangeableException()
        {
        }
    }

    /// <summary>
    /// Is the exception that gets thrown if the MapGuide <see cref="RenderingOptions.RenderRasterAnnotations"/>
    /// option is set to true, there is a renritor map within the plot and an autocad block wants to map something
    /// on its context. Since this use-case is impossible to implement it ends up with this exception.
    /// </summary>
    public class PlotMapAutoCadBlockHandlingException : PlotRuntimeException
    {
        private long mDraworderIndex;
        private string mPlotName;

        /// <summary>
        /// No message reaches the base class, and plotName is stored unchecked, so PlotName may be
        /// null. The draw order index corresponds to the plot map's DrawIndex.
        /// </summary>
        public PlotMapAutoCadBlockHandlingException(long draworderIndex, string plotName)
        {
            this.mDraworderIndex = draworderIndex;
            this.mPlotName = plotName;
        }

        /// <summary>
        /// This leaves DrawOrderIndex at 0 and PlotName null.
        /// </summary>
        public PlotMapAutoCadBlockHandlingException()
        {
        }

        /// <summary>
        /// Gets the index of the <see cref="IPlotMap.DrawIndex"/> property of the plot map the problem happened at.
        /// </summary>
        public Int64 DrawOrderIndex
        {
            get
            {
                return this.mDraworderIndex;
            }
        }

        /// <summary>
        /// Gets the name of the plot the problem happened at.
        /// </summary>
        public String PlotName
        {
            get
            {
                return this.mPlotName;
            }
        }
    }

    /// <summary>
    /// This is the root of engine state errors. Catching it also catches
    /// PlotConfigurationInvalidException, PlotEngineBussyException and MustPlotToFileException.
    /// </summary>
    public class PlotEngineStateException : PltApiException
    {
        public PlotEngineStateException(String message) : base(message)
        {
        }
        public PlotEngineStateException()
        {
        }
    }

    /// <summary>
    /// This derives from PlotEngineStateException, so handlers for engine state also see
    /// configuration errors.
    /// </summary>
    public class PlotConfigurationInvalidException : PlotEngineStateException
    {
        public PlotConfigurationInvalidException(String message) : base(message)
        {
        }
        public PlotConfigurationInvalidException()
        {
        }
    }

    /// <summary>
    /// A busy engine is reported as an engine state error, not as a data or process error.
    /// </summary>
    public class PlotEngineBussyException : PlotEngineStateException
    {
        public PlotEngineBussyException(String message) : base(message)
        {
        }
        public PlotEngineBussyException()
        {
        }
    }

    /// <summary>
    /// This sits under PlotConfigurationInvalidException, so a catch for invalid configuration also
    /// handles it.
    /// </summary>
    public class MustPlotToFileException : PlotConfigurationInvalidException
    {
        public MustPlotToFileException(String message) : base(message)
        {
        }
        public MustPlotToFileException()
        {
        }
    }

    /// <summary>
    /// This belongs to the PlotDataInvalidException family together with the scale, style sheet,
    /// SRID, coordinate system and length unit errors.
    /// </summary>
    public class PlotInsertionPointInvalidException : PlotDataInvalidException
    {
        public PlotInsertionPointInvalidException(String message) : base(message)
        {
        }
        public PlotInsertionPointInvalidException()
        {
        }
    }

    /// <summary>
    /// This is a sibling of PlotScaleTooLargeException, not its base. Catching this type does not
    /// catch the too-large case.
    /// </summary>
    public class PlotScaleInvalidException : PlotDataInvalidException
    {
        public PlotScaleInvalidException(String message) : base(message)
        {
        }
        public PlotScaleInvalidException()
        {
        }
    }

    /// <summary>
    /// This derives directly from PlotDataInvalidException. Catch it separately or catch the common
    /// base.
    /// </summary>
    public class PlotScaleTooLargeException : PlotDataInvalidException
    {
        public PlotScaleTooLargeException(String message) : base(message)
        {
        }
        public PlotScaleTooLargeException()
        {
        }
    }

    /// <summary>
    /// This reports an invalid style sheet as a data error.
    /// </summary>
    public class PlotStyleSheetInvalidException : PlotDataInvalidException
    {
        public PlotStyleSheetInvalidException(String message) : base(message)
        {
        }
        public PlotStyleSheetInvalidException()
        {
        }
    }

    public class UnknownSridException : PlotDataInvalidException
    {
        private long mUnknownSrid;

        /// <summary>
        /// The SRID is formatted into the base message, and this is the only constructor. Every
        /// instance therefore carries both a message and the code.
        /// </summary>
        public UnknownSridException(long unknownSrid)
            : base(String.Format("The SRID {0} is not known by Renritor", unknownSrid))
        {
            mUnknownSrid = unknownSrid;
        }

        public Int64 UnknownSrid
        {
            get
            {
                return this.mUnknownSrid;
            }
        }
    }

    /// <summary>
    /// This carries the draw index, plot name and code separately from the message.
    /// </summary>
    public class PlotMapCsUnsupportedException : PlotDataInvalidException
    {
        private Int64 mMapDrawOrderIndex;
        private String mPlotBaseName;
        private String mMapCsCode;

        private void InitDefaults(String plotBaseName, Int64 mapDrawOrderIndex, String mapCsCode)
        {
            this.mPlotBaseName = plotBaseName;
            this.mMapCsCode = mapCsCode;
            this.mMapDrawOrderIndex = mapDrawOrderIndex;
        }

        /// <summary>
        /// plotMap and plotMap.Parent are dereferenced in the base call, which runs before this
        /// body. A null map or a map without a parent fails while the message is being built.
        /// </summary>
        public PlotMapCsUnsupportedException(IPlotMap plotMap, String unsupportedCsCode)
            : base(string.Format("The Display Model of the map place holder with the draw order index [{0}] " +
                "of plot(-template) '{1}' has the coordinate system code '{2}' set which is invalid or unsupported, respectively.",
					 plotMap.DrawIndex, plotMap.Parent.Name, unsupportedCsCode))
        {
            // The stored fields repeat the values formatted into the message, so handlers can read
            // them without parsing text.
            this.InitDefaults(plotMap.Parent.Name, plotMap.DrawIndex, unsupportedCsCode);
        }

        public PlotMapCsUnsupportedException()
        {
            // Defaults are empty strings and draw index 0, so the string properties never return
            // null on this path.
            this.InitDefaults(string.Empty, 0, string.Empty);
        }

        /// <summary>
        /// Gets the placeholder's draw order index of the map that is reponsible for the exception.
        /// </summary>
        public Int64 MapDrawOrderIndex
        {
            get
            {
                return this.mMapDrawOrderIndex;
            }
        }
        /// <summary>
        /// Gets the name of the plot(-template) in which the map place holder,
        /// that is reponsible for the exception, lives.
        /// </summary>
        public String PlotBaseName
        {
            get
            {
                return this.mPlotBaseName;
            }
        }
        /// <summary>
        /// Gets the coordinate system code of the display model of the map that is reponsible for the exception.
        /// </summary>
        public String MapCsCode
        {
            get
            {
                return this.mMapCsCode;
            }
        }
    }

    /// <summary>
    /// This records FIDs and names rather than the plot objects themselves.
    /// </summary>
    public class UnsupportedLengthUnitException : PlotDataInvalidException
    {
        private Int64 mPlotEntityFid;
        private Int64 mPlotBaseFid;
        private String mPlotBaseName;
        private MeasuringUnit mLengthUnit;
        private Type mEntityType;

        /// <summary>
        /// Passing null here raises ArgumentNullException from inside this constructor, so the
        /// throw site gets that exception instead of this one. Both checks must come before the FID
        /// and Name reads, which would otherwise dereference null.
        /// </summary>
        public UnsupportedLengthUnitException(IPlotBase parentPlotBase, IPlotEntity plotEntity, MeasuringUnit lengthUnit)
        {
            //Throws an args exception if null is argument.
            if (null == parentPlotBase)
            {
                throw new ArgumentNullException("parentPlotBase");
            }
            if (null == plotEntity)
            {
                throw new ArgumentNullException("plotEntity");
            }
            this.mPlotBaseFid = parentPlotBase.Feature.FID;
            this.mPlotBaseName = parentPlotBase.Name;
            this.mPlotEntityFid = plotEntity.Feature.FID;
            // This holds the runtime type of the entity, not the declared interface, so callers
            // can tell which concrete plot entity carried the unit.
            this.mEntityType = plotEntity.GetType();
            // Enum.IsDefined is false for any value that is not a declared member, such as a cast
            // integer or a combination of members. Such values are stored as Unknown, so
            // LengthUnit only ever returns a declared MeasuringUnit.
            if (false == Enum.IsDefined(typeof(MeasuringUnit), lengthUnit))
            {
                lengthUnit = MeasuringUnit.Unknown;
            }
            this.mLengthUnit = lengthUnit;
        }

        public UnsupportedLengthUnitException()
        {
            // -1 stands for "no feature" in both FIDs. The parameterless instance therefore
            // reports -1 FIDs, an empty name, Unknown unit and a null EntityType.
            this.mPlotEntityFid = -1;
            this.mPlotBaseFid = -1;
            this.mPlotBaseName = string.Empty;
            this.mLengthUnit = MeasuringUnit.Unknown;
            this.mEntityType = null;
        }


        /// <summary>
        /// Gets the unique fid of the <see cref="IPlotBase">plot or plot template</see>
        /// in which the <see cref="MeasuringUnit">length unit</see> causes this exception. 
        /// See also <see cref="PlotBaseName"/>.
        /// </summary>
        public Int64 PlotBaseFid
        {
            get
            {
                return this.mPlotBaseFid;
            }
        }
        /// <summary>
        /// Gets the plot(-template) name of the <see cref="IPlotBase">plot or plot template</see>
        /// in which the <see cref="MeasuringUnit">length unit</see> causes this exception.
        /// </summary>
        public String PlotBaseName
        {
            get
            {
                return this.mPlotBaseName;
            }
        }
        /// <summary>
        /// Gets the unique fid of the <see cref="IPlotEntity">plot entity</see>
        /// that carries the <see cref="MeasuringUnit">length unit</see>
        /// which causes this exception.
        /// See also <see cref="EntityType"/>.
        /// </summary>
        public Int64 PlotEntityFid
        {
            get
            {
                return this.mPlotEntityFid;
            }
        }
        /// <summary>
        /// Gets the <see cref="Type"/> object of the <see cref="IPlotEntity">plot entity</see>
        /// that carries the <see cref="MeasuringUnit">length unit</see>
        /// which causes this exception.
        /// </summary>
        public Type EntityType
        {
            get
            {
                return this.mEntityType;
            }
        }

        /// <summary>
        /// Gets the <see cref="MeasuringUnit">length unit</see>
        /// which causes this exception.
        /// See also <see cref="EntityType"/>.
        /// </summary>
        public MeasuringUnit LengthUnit
        {
            get
            {
                return this.mLengthUnit;
            }
        }
    }

    /// <summary>
    /// This shares PlotProcessException with the layout-not-found case.
    /// </summary>
    public class PlotViewportNotFoundException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the PlotViewportNotFoundException class
        /// </summary>
        public PlotViewportNotFoundException(String message)
            : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotViewportNotFoundException class
        /// </summary>
        public PlotViewportNotFoundException()
        {
        }
    }

    /// <summary>
    /// Do not use anymore - will be removed in TB2012.
    /// </summary>
    [Obsolete("Don't use - will be removed in TB2012")]
    public class PlotMainViewportNotFoundException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the PlotMainViewportNotFoundException class
        /// </summary>
        public PlotMainViewportNotFoundException(String message) : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotMainViewportNotFoundException class
        /// </summary>
        public PlotMainViewportNotFoundException()
        {
        }
    }

    /// <summary>
    /// The inner exception constructor keeps the original I/O failure available as InnerException.
    /// </summary>
    public class PlotOutputFileAccessException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the PlotOutputFileAccessException class
        /// </summary>
        public PlotOutputFileAccessException(Exception innerException)
            : base(innerException)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotOutputFileAccessException class
        /// </summary>
        public PlotOutputFileAccessException(String message) : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotOutputFileAccessException class
        /// </summary>
        public PlotOutputFileAccessException()
        {
        }
    }

    /// <summary>
    /// This is a process error, separate from PlotOutputFileAccessException, so an existing file
    /// can be handled apart from access failures.
    /// </summary>
    public class PlotOutputFileExistsException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the PlotOutputFileExistsException class
        /// </summary>
        public PlotOutputFileExistsException(String message) : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotOutputFileExistsException class
        /// </summary>
        public PlotOutputFileExistsException()
        {
        }
    }

    /// <summary>
    /// This reports a DWG export failure for a display model map, identified by its resource id.
    /// </summary>
    public class PlotMapDwgExportException : PlotProcessException
    {
        private String mDmMapResourceId;

        public PlotMapDwgExportException(IDisplayModelMap displayModelMap)
        {
            // The null check must run before ResourceId is read. A null map surfaces as
            // ArgumentNullException instead of this exception.
            if (null == displayModelMap)
            {
                throw new System.ArgumentNullException("displayModelMap");
            }
            // Only the resource id string is kept, not the map object, so the exception does not
            // hold a reference to the display model map.
            this.mDmMapResourceId = displayModelMap.ResourceId;
        }
        public PlotMapDwgExportException()
        {
            // Without a map the id is empty rather than null.
            this.mDmMapResourceId = string.Empty;
        }
        public String DmMapResourceId
        {
            get
            {
                return this.mDmMapResourceId;
            }
        }
    }

    /// <summary>
    /// This is raised as a process error, so catching PlotProcessException covers it.
    /// </summary>
    public class PlotterInvalidException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the PlotterInvalidException class
        /// </summary>
        public PlotterInvalidException(String message)
            : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the PlotterInvalidException class
        /// </summary>
        public PlotterInvalidException()
        {
        }
    }

    /// <summary>
    /// Legacy - to be replaced by a CsUnsupportedException.
    /// </summary>
    public class DMMapCsConfigurationException : PlotProcessException
    {
        private String mDmMapName;
        private String mCurrentCsCode;
        private String mExpectedCsCode;

        /// <summary>
        /// No message is passed to the base, so the details are available only through the
        /// properties.
        /// </summary>
        public DMMapCsConfigurationException(String dmMapName, String currentCsCode, String expectedCsCode)
        {
            if (String.IsNullOrEmpty(dmMapName))
            {
                // A null or empty map name is replaced by the localized "string_UnknownMap" text,
                // so messages built from DmMapName always name something.
                this.mDmMapName = PltResources.Instance.GetString("string_UnknownMap");
            }
            else
            {
                this.mDmMapName = dmMapName;
            }
            // Null codes are turned into empty strings. Because this is the only constructor,
            // CurrentCsCode and ExpectedCsCode never return null.
            if (String.IsNullOrEmpty(currentCsCode))
            {
                this.mCurrentCsCode = String.Empty;
            }
            else
            {
                this.mCurrentCsCode = currentCsCode;
            }
            if (String.IsNullOrEmpty(expectedCsCode))
            {
                this.mExpectedCsCode = String.Empty;
            }
            else
            {
                this.mExpectedCsCode = expectedCsCode;
            }
        }

        /// <summary>
        /// Gets the name of the display model map that has a coordinate system problem
        /// </summary>
        public String DmMapName
        {
            get
            {
                return this.mDmMapName;
            }
        }

        /// <summary>
        /// Gets the code of the coordinate system which the display model map currently has
        /// assigned to it and which is not supported for plotting.
        /// </summary>
        public String CurrentCsCode
        {
            get
            {
                return this.mCurrentCsCode;
            }
        }

        /// <summary>
        /// Gets the code of the supported coordinate system that the display model map is expected to have
        /// assigned to it.
        /// </summary>
        public String ExpectedCsCode
        {
            get
            {
                return this.mExpectedCsCode;
            }
        }
    }

    /// <summary>
    /// Legacy - to be replaced by a CsUnsupportedException.
    /// </summary>
    public class DocumentWktUnsupportedException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the DocumentWktUnsupportedException class
        /// </summary>
        public DocumentWktUnsupportedException()
        {
        }
    }

    /// <summary>
    /// Legacy - to be replaced by a PlotEngineStateException.
    /// </summary>
    public class TemporaryFileAccessException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the TemporaryFileAccessException class
        /// </summary>
        public TemporaryFileAccessException(Exception innerException) : base(innerException)
        {
        }
        /// <summary>
        /// Creates a new instance of the TemporaryFileAccessException class
        /// </summary>
        public TemporaryFileAccessException(String message) : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the TemporaryFileAccessException class
        /// </summary>
        public TemporaryFileAccessException()
        {
        }
    }

    /// <summary>
    /// Legacy - to be replaced by a PlotProcessException.
    /// </summary>
    public class ExternalDwgNotReadableException : PlotProcessException
    {
        /// <summary>
        /// Creates a new instance of the ExternalDwgNotReadableException class
        /// </summary>
        public ExternalDwgNotReadableException(Exception innerException)
            : base(innerException)
        {
        }
        /// <summary>
        /// Creates a new instance of the ExternalDwgNotReadableException class
        /// </summary>
        public ExternalDwgNotReadableException(String message) : base(message)
        {
        }
        /// <summary>
        /// Creates a new instance of the ExternalDwgNotReadableException class
        /// </summary>
        public ExternalDwgNotReadableException()
        {
        }
    }
}
