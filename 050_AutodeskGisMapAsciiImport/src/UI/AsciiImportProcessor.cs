/*
 * Reads a delimited text file of survey points and turns each row into a block reference in the
 * active AutoCAD drawing. It can also return a preview reader or just measure the points' 2D
 * extent. A static table of ImportAsciiFormat entries supplies the ParserConfig that drives
 * AsciiParser, and each parsed row becomes an AsciiPoint whose values are read by PropertyIdType.
 * The Mappings table can redirect the X and Y columns and route columns into block attributes.
 * Callers set Converter before Get2DExtent or Import, and set BlockName, BlockUnits and Mappings
 * before Import. Row errors either propagate at once or collect in the shared exception list, but
 * a cancel always propagates.
 */
using System;
using System.Collections;

using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;

using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    /// <summary>
    /// One instance holds the settings for an import session. Each file method builds its own
    /// parser or reader per call, so only the settings and the exception list carry over between
    /// calls.
    /// </summary>
    internal class AsciiImportProcessor
    {
        //Structures storing the exceptions thrown during import
        private bool accumulateExceptions;
        /// <summary>
        /// Filled by HandleException and by the read-error paths of Get2DExtent and Import when
        /// accumulating. Nothing in this class clears it, so errors from successive calls on one
        /// instance are reported together.
        /// </summary>
        private ArrayList exceptions = new ArrayList();

        //System provided ASCII formats
        private static ImportAsciiFormat[] formats;

        //Converter object that maps ASCII data to targeted coordinate system & units
        private ICoordUnitsConverterBase converter = null;

        //The targeted block name used for import
        private String blockName = String.Empty;
        /// <summary>
        /// Copied onto the BlockUnit of every block reference that Import creates; stays meters
        /// unless a caller sets BlockUnits.
        /// </summary>
        private UnitsValue blockUnits = UnitsValue.Meters;

        //Maps that map block attribute to ascii data column
        private Hashtable mappings = new Hashtable();
        private bool isDefaultBlock = false;

        //Used by import process to detect user cancel during import
        private ICancelHandler cancelHandler;

        //Public accessors
        //Returns a collection of ASCII formats currently supported by the import utility
        public static ImportAsciiFormat[] Formats
        {
            get
            {
                // The table is built on the first read, and every later read returns that same
                // cached array, so a change made to one of its ImportAsciiFormat objects is seen
                // by all later callers.
                if (formats == null)
                    return GenerateFormats();
                else
                    return formats;
            }
        }

        /// <summary>
        /// Builds 21 built-in formats in the order they are added and caches them in the static
        /// field. Formats come in pairs with the same column types and index array, differing only
        /// in separator: comma for those labelled ending in C, space for those ending in S.
        /// </summary>
        private static ImportAsciiFormat[] GenerateFormats()
        {
            ArrayList formatList = new ArrayList();

            // DNEZC
            int SeparatorChar = ',';
            ParserConfig parserConfig = null;
            ImportAsciiFormat importAsciiFormat = null;

            //1. DNEZC
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>
            Type[] expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<property>>,<<Point>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, -1, 0 });
            // The five-entry index array goes to ParserConfig. In every format here its
            // non-negative values are positions within expectedTypes, so DNEZC's 2, 1, 3 and 0 all
            // fall inside its four columns, and -1 fills a slot the format has no column for. The
            // display name comes from the resource file and is an empty string when the key is
            // missing.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiDnezcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //2. DNEZS
            SeparatorChar = ' ';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<property>>,<<Point>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, -1, 0 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiDnezsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //3. ENZC
            SeparatorChar = ',';
            //-Types definition <<Easting>>,<<Northing>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Easting>>,<<Northing>>,<<Property>>,<<Elevation>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 0, 1, 2, -1, -1 });
            // ENZ files have only three numeric columns, so the last two slots are both -1 and no
            // string column is referenced.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiEnzcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //4. ENZS
            SeparatorChar = ' ';
            //-Types definition <<Easting>>,<<Northing>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Easting>>,<<Northing>>,<<Property>>,<<Elevation>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 0, 1, 2, -1, -1 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiEnzsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //5. ENZDC
            SeparatorChar = ',';
            //-Types definition <<Easting>>,<<Northing>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Easting>>,<<Northing>>,<<Property>>,<<Elevation>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 0, 1, 2, -1, 3 });
            // Adding the description column at position 3 fills the fifth slot that ENZC left at
            // -1; the first three indices stay the same.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiEnzdcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //6. ENZDS
            SeparatorChar = ' ';
            //-Types definition <<Easting>>,<<Northing>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Easting>>,<<Northing>>,<<Property>>,<<Elevation>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 0, 1, 2, -1, 3 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiEnzdsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //7. NEZC
            SeparatorChar = ',';
            //-Types definition <<Northing>>,<<Easting>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Property>>,<<Elevation>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 0, 2, -1, -1 });
            // Compared with ENZC, only the first two indices swap (1, 0 instead of 0, 1), matching
            // the reversed column order in the type comment; the remaining slots are unchanged.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiNezcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //8. NEZS
            SeparatorChar = ' ';
            //-Types definition <<Northing>>,<<Easting>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Property>>,<<Elevation>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 0, 2, -1, -1 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiNezsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);


            //9. NEZDC
            SeparatorChar = ',';
            //-Types definition <<Northing>>,<<Easting>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Northing>>,<<Easting>>,<<Property>>,<<Elevation>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 0, 2, -1, 3 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiNezdcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //10. NEZDS
            SeparatorChar = ' ';
            //-Types definition <<Northing>>,<<Easting>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Northing>>,<<Easting>>,<<Property>>,<<Elevation>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 0, 2, -1, 3 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiNezdsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            // PENZC
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Easting>>,<<Northing>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Easting>>,<<Northing>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 2, 3, 0, -1 });
            // The string point column sits at position 0 and its index moves into the fourth slot,
            // while the three numeric columns shift to positions 1 through 3.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPenzcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //2. PENZS
            SeparatorChar = ' ';
            //-Types definition <<Point>>,<<Easting>>,<<Northing>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Easting>>,<<Northing>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 2, 3, 0, -1 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPenzsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //3. PENZDC
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Easting>>,<<Northing>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Easting>>,<<Northing>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 2, 3, 0, 4 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPenzdcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //4. PENZDS
            SeparatorChar = ' ';
            //-Types definition <<Point>>,<<Easting>>,<<Northing>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Easting>>,<<Northing>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 1, 2, 3, 0, 4 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPenzdsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            // PNEC
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, -1, 0, -1 });
            // PNE files carry no elevation, so with only three columns the third slot is -1
            // alongside the fifth.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPnecImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //2. PNES
            SeparatorChar = ' ';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, -1, 0, -1 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPnesImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //3. PNEZC
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, 0, -1 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPnezcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //4. PNEZS
            SeparatorChar = ' ';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, 0, -1 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPnezsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //5. PNEZDC
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, 0, 4 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPnezdcImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            //6. PNEZDS
            SeparatorChar = ' ';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, 0, 4 });
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiPnezdsImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            // AUTODESK (PNEZD)
            SeparatorChar = ',';
            //-Types definition <<Point>>,<<Northing>>,<<Easting>>,<<Elevation>>,<<Description>>
            expectedTypes = new Type[] { typeof(String), typeof(double), typeof(double), typeof(double), typeof(String) };
            //-Mapping <<Northing>>,<<Easting>>,<<Elevation>>,<<Point>>,<<Description>>
            parserConfig = new ParserConfig((char)SeparatorChar, expectedTypes, new int[] { 2, 1, 3, 0, 4 });
            // Same separator, column types and index array as PNEZDC; only the resource name
            // differs.
            importAsciiFormat = new ImportAsciiFormat(LocalizedStrings.GetString("AsciiAutodeskImportFormatName"), parserConfig);
            formatList.Add(importAsciiFormat);

            // ToArray with the element type yields a typed ImportAsciiFormat array. Storing it in
            // the static field before returning means Formats never calls this method again.
            formats = formatList.ToArray(typeof(ImportAsciiFormat)) as ImportAsciiFormat[];
            return formats;
        }

        //The method is used by the importer to check if use pressed
        //cancel button on the progress indicator UI
        public void CheckThrowOperationCancelled()
        {
            // Throws a plain Exception with the localized cancel message. Get2DExtent and Import
            // call this before each row, outside their inner try blocks, so it escapes the loop
            // whatever AccumulateExceptions says.
            if (IsOperationCanceled)
                throw new Exception(LocalizedStrings.GetString("ExcImportOperationCanceled"));
        }

        //Public accessor
        public bool IsOperationCanceled
        {
            get
            {
                // Always false when no handler is set. With IOCancelHandler, a handler whose
                // progress indicator has been released also reports cancelled.
                return (cancelHandler != null) && cancelHandler.IsOperationCanceled;
            }
        }

        /// <summary>
        /// When false, which is the default, the first read or row error is rethrown. When true,
        /// errors are collected into Exceptions and the loop moves on. The value is also copied
        /// onto each AsciiParser, whose own collected errors are merged in once a pass finishes.
        /// </summary>
        public bool AccumulateExceptions
        {
            get { return accumulateExceptions; }
            set { accumulateExceptions = value; }
        }

        public Exception[] Exceptions
        {
            get
            {
                // Builds a new array on every read, so the caller gets a snapshot that later
                // errors do not change.
                return exceptions.ToArray(typeof(Exception)) as Exception[];
            }
        }

        /// <summary>
        /// Used for failures while turning a parsed row into a point or block reference. A cancel
        /// takes priority: once the handler reports cancelled, even an accumulating import
        /// rethrows, which ends the loop.
        /// </summary>
        public void HandleException(Exception exc)
        {
            //Check is user cancelled?
            //Don't continue if user cancelled, throw it
            if (IsOperationCanceled)
                throw exc;

            //Check if nedded to collect exceptions during iteration?
            if (accumulateExceptions)
                exceptions.Add(exc);
            else
                throw exc;
        }

        public bool IsDefaultBlock
        {
            get { return isDefaultBlock; }
            set { isDefaultBlock = value; }
        }

        public UnitsValue BlockUnits
        {
            get { return blockUnits; }
            set { blockUnits = value; }
        }

        /// <summary>
        /// Import looks this name up in the active drawing's block table and inserts that
        /// definition for every point.
        /// </summary>
        public String BlockName
        {
            get { return blockName; }
            set { blockName = value; }
        }

        /// <summary>
        /// Keys are strings, and values must be PropertyIdType because both Get2DExtent and Import
        /// cast them. Keys X and Y choose which column feeds each coordinate. Every key is also
        /// matched against the target block's attribute tags, so an attribute tagged X or Y would
        /// be filled as well.
        /// </summary>
        public Hashtable Mappings
        {
            get { return mappings; }
            set { mappings = value; }
        }

        /// <summary>
        /// Starts null and is dereferenced unconditionally by Get2DExtent and Import, so it must be
        /// set before either runs.
        /// </summary>
        public ICoordUnitsConverterBase Converter
        {
            get { return converter; }
            set { converter = value; }
        }
        public ICancelHandler CancelHandler
        {
            get { return cancelHandler; }
            set { cancelHandler = value; }
        }

        //Returns a IPreviewDataReader object to iterate the points in the
        //ASCII file.

        //List contents (coordinates etc.) so don't do any unit conversion yet they
        //are subject to change at Converter.ConvertCoordinate & Converter.ConvertUnits
        public IPreviewDataReader ImportPreview(String fileName, ImportAsciiFormat format)
        {
            // A null format and a format without a ParserConfig both raise the same localized
            // invalid-type error.
            if (format == null)
                throw new Exception(LocalizedStrings.GetString("ExclImportInvalidType"));

            ParserConfig config = format.ParserConfig;
            if (config == null)
                throw new Exception(LocalizedStrings.GetString("ExclImportInvalidType"));

            // AssignRoles is handed the new reader's property names together with the format's
            // config before the reader is returned; the values the reader yields are not yet unit-
            // or coordinate-converted.
            PreviewDataReader reader = new PreviewDataReader(config, fileName);
            ColumnDescriptor.AssignRoles(reader.PropertyNames, config);
            return reader;
        }

        //GetExtent returns the overall extent of the parsed collection
        //The returned overal extent is in targeted coordinate system & units
        //Values of zero are returned if the source file is empty. Returned value
        //count specifies total number of records extracted from the source file.
        public double[] Get2DExtent(String fileName, ImportAsciiFormat format, ref long count)
        {
            // Reset first so the caller's prior value is not added to; it counts only rows that
            // became points.
            count = 0;

            if (format == null)
                throw new Exception(LocalizedStrings.GetString("ExclImportInvalidType"));

            // A fresh parser is built from the format's separator, comment character and expected
            // column types on every call.
            AsciiParser parser = new AsciiParser(format.ParserConfig.SeparatorChar, format.ParserConfig.CommentChar, format.ParserConfig.ExpectedTypes);
            parser.FileName = fileName;
            parser.AccumulateExceptions = this.AccumulateExceptions;

            // Holds minX, minY, maxX, maxY in that order, and stays all zeros until the first
            // counted point.
            double[] exts = new double[4];
            bool bMore = true;

            try
            {
                // A Mappings entry under X or Y redirects which column feeds that axis; without
                // one the X and Y columns are used. Elevation plays no part in this 2D box.
                PropertyIdType xId = mappings.Contains("X") ? (PropertyIdType)mappings["X"] : PropertyIdType.X;
                PropertyIdType yId = mappings.Contains("Y") ? (PropertyIdType)mappings["Y"] : PropertyIdType.Y;

                while (bMore)
                {
                    CheckThrowOperationCancelled();

                    //Read the next row
                    try
                    {
                        bMore = parser.ReadNext();
                    }
                    catch (Exception exc)
                    {
                        // When accumulating, a read error is logged and the loop tries the next
                        // read. Otherwise it rethrows, and the pass ends with no extent returned.
                        if (AccumulateExceptions)
                        {
                            this.exceptions.Add(exc);
                            bMore = true;
                            continue;
                        }
                        else
                            throw exc;
                    }

                    if (!bMore)
                        break;

                    //Retrieve one row of data
                    object[] objs = parser.GetRow();
                    // A null row is skipped and not counted.
                    if (objs == null)
                        continue;

                    try
                    {
                        //Create a new point
                        AsciiPoint pt = new AsciiPoint(objs, format.ParserConfig.IndexProps);

                        // A coordinate whose column the point lacks is taken as 0, and that point
                        // still counts and pulls the box toward the origin on that axis.
                        double x = 0;
                        double y = 0;

                        //Extract northing / easting
                        x = pt.IsDataColumnSpecified(xId) ? ((double)pt.GetDataColumn(xId)) : 0;
                        y = pt.IsDataColumnSpecified(yId) ? ((double)pt.GetDataColumn(yId)) : 0;

                        // Only rows that got this far are counted; a row that throws while
                        // building its point is not.
                        count = count + 1;

                        //The first point starts the extent
                        if (count == 1)
                        {
                            // The first point seeds both corners. With points (5, 2) then (3, 7),
                            // the first sets exts to [5, 2, 5, 2] and the second brings it to [3,
                            // 2, 5, 7].
                            exts[0] = exts[2] = x;
                            exts[1] = exts[3] = y;
                        }

                        //Extract current point extents
                        exts[0] = Math.Min(x, exts[0]);
                        exts[1] = Math.Min(y, exts[1]);
                        exts[2] = Math.Max(x, exts[2]);
                        exts[3] = Math.Max(y, exts[3]);

                    }
                    catch (Exception exc)
                    {
                        HandleException(exc);
                    }
                }
                //If accumulating errors, append to my own collection
                if (AccumulateExceptions)
                {
                    // The parser's own collected errors are merged only after the loop ends
                    // normally.
                    this.exceptions.AddRange(parser.Exceptions);
                }
            }
            finally
            {
                // Runs even when the loop throws, though the result is then not returned. Only the
                // min and max corners pass through ConvertCoordinate, each on its own, and no
                // units conversion is applied. For an empty file the zero corners are converted
                // too, so the result is the converted origin rather than zeros.
                if (converter.NeedsCoordSysConversion)
                {
                    double[] newPt = converter.ConvertCoordinate(exts[0], exts[1]);
                    exts[0] = newPt[0];
                    exts[1] = newPt[1];

                    newPt = converter.ConvertCoordinate(exts[2], exts[3]);
                    exts[2] = newPt[0];
                    exts[3] = newPt[1];
                }
            }
            return exts;
        }

        //This function creates a block reference for each point parsed from the source file
        public bool Import(String fileName, ImportAsciiFormat format, double blockScale)
        {
            if (format == null)
                throw new Exception(LocalizedStrings.GetString("ExclImportInvalidType"));

            AsciiParser parser = new AsciiParser(format.ParserConfig.SeparatorChar, format.ParserConfig.CommentChar, format.ParserConfig.ExpectedTypes);
            parser.FileName = fileName;
            parser.AccumulateExceptions = this.AccumulateExceptions;

            // Set as soon as ReadNext first reports a row, even if every later row is null or
            // fails, so true means the file yielded data, not that any block was placed.
            bool isSuccess = false;
            bool bMore = true;
            Database db = Application.DocumentManager.MdiActiveDocument.Database;

            // The finally below commits whether the loop ends normally or throws, including on
            // cancel, so block references created before the stop remain in the drawing.
            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                try
                {
                    //Open the Block table 
                    BlockTable bt = (BlockTable)trans.GetObject(db.BlockTableId, OpenMode.ForRead);

                    // The definition is opened read-only; its entities are enumerated later to
                    // find attribute definitions.
                    ObjectId btrId = bt[blockName];
                    BlockTableRecord btr = (BlockTableRecord)trans.GetObject(btrId, OpenMode.ForRead);

                    PropertyIdType xId = mappings.Contains("X") ? (PropertyIdType)mappings["X"] : PropertyIdType.X;
                    PropertyIdType yId = mappings.Contains("Y") ? (PropertyIdType)mappings["Y"] : PropertyIdType.Y;
                    // Elevation always comes from the ELEVATION column; Mappings cannot redirect
                    // it the way it can X and Y.
                    PropertyIdType zId = PropertyIdType.ELEVATION;

                    while (bMore)
                    {
                        CheckThrowOperationCancelled();

                        //Read the next row
                        try
                        {
                            bMore = parser.ReadNext();
                        }
                        catch (Exception exc)
                        {
                            // Same policy as in Get2DExtent: log the read error and read on when
                            // accumulating, otherwise rethrow, which still reaches the commit in
                            // the finally.
                            if (AccumulateExceptions)
                            {
                                this.exceptions.Add(exc);
                                bMore = true;
                                continue;
                            }
                            else
                                throw exc;
                        }

                        if (!bMore)
                            break;

                        //Got some rows
                        isSuccess = true;

                        //Retrieve one row of data
                        object[] objs = parser.GetRow();
                        // A null row is skipped after isSuccess has already been set.
                        if (objs == null)
                            continue;

                        try
                        {
                            //Create a new point
                            AsciiPoint pt = new AsciiPoint(objs, format.ParserConfig.IndexProps);

                            double x = 0;
                            double y = 0;
                            double z = 0;

                            //Extract northing / easting

                            x = pt.IsDataColumnSpecified(xId) ? ((double)pt.GetDataColumn(xId)) : 0;
                            // A missing X or Y column places the block at 0 on that axis.
                            y = pt.IsDataColumnSpecified(yId) ? ((double)pt.GetDataColumn(yId)) : 0;

                            //Scale the units from the import units to the drawing units
                            if (converter.NeedsCoordSysConversion)
                            {
                                // X and Y pass through ConvertCoordinate, and only when the
                                // converter reports a coordinate-system change; they get no
                                // separate units conversion here.
                                double[] newPt = converter.ConvertCoordinate(x, y);
                                x = newPt[0];
                                y = newPt[1];
                            }

                            // Z stays 0 when the point has no elevation column. Otherwise
                            // ConvertUnits is applied, but only when NeedsUnitsConversion is set.
                            if (pt.IsDataColumnSpecified(zId))
                            {
                                z = (double)pt.GetDataColumn(zId);
                                if (converter.NeedsUnitsConversion)
                                    z = converter.ConvertUnits(z);
                            }

                            //Create a block reference for the point
                            BlockReference br = new BlockReference(new Point3d(x, y, z), btrId);
                            // One factor applies to all three axes.
                            br.ScaleFactors = new Scale3d(blockScale);
                            br.BlockUnit = BlockUnits; //because showing up scaled incorrectly
                            // The current space is reopened for write on each row within the same
                            // transaction. AppendEntity must come before AddNewlyCreatedDBObject
                            // so the entity is in the database when the transaction takes it over.
                            BlockTableRecord space = (BlockTableRecord)trans.GetObject(HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite);
                            space.AppendEntity(br);
                            trans.AddNewlyCreatedDBObject(br, true);

                            //add attributes...First find out if the block table record has attribute
                            BlockTableRecordEnumerator et = btr.GetEnumerator();

                            // Every entity in the block definition is visited. Only attribute
                            // definitions whose tag is a key in Mappings get an attribute
                            // reference; the rest are left off the inserted block.
                            while (et.MoveNext())
                            {
                                AttributeDefinition attDef = trans.GetObject(et.Current, OpenMode.ForRead) as AttributeDefinition;
                                if (attDef != null)
                                {
                                    if (this.mappings.Contains(attDef.Tag))
                                    {
                                        AttributeReference ar = new AttributeReference();
                                        ar.SetPropertiesFrom(attDef);
                                        ar.Tag = attDef.Tag;
                                        PropertyIdType id = (PropertyIdType)this.mappings[attDef.Tag];

                                        // The elevation attribute shows z after any units
                                        // conversion, not the raw column value. Other attributes
                                        // show the column value's ToString, and a missing column
                                        // leaves the text empty.
                                        if (zId == id)
                                        {
                                            //The elevation attribute shows the insertion elevation
                                            if (pt.IsDataColumnSpecified(id))
                                                ar.TextString = z.ToString();
                                            else
                                                ar.TextString = String.Empty;
                                        }
                                        else
                                        {
                                            if (pt.IsDataColumnSpecified(id))
                                                ar.TextString = pt.GetDataColumn(id).ToString();
                                            else
                                                ar.TextString = String.Empty;
                                        }

                                        // The attribute's X and Y offsets are scaled with the
                                        // block and added to the insertion point, while its Z
                                        // offset is added unscaled. An attribute at (1, 2, 0) with
                                        // blockScale 2, inserted at (100, 50, 5), lands at (102,
                                        // 54, 5).
                                        ar.Position = new Point3d(attDef.Position.X * blockScale + x, attDef.Position.Y * blockScale + y, attDef.Position.Z + z);
                                        // The text height scales with the block so the attribute
                                        // keeps its size relative to the inserted block.
                                        ar.Height = attDef.Height * blockScale;

                                        // The attribute is attached to the block reference first
                                        // and then registered with the transaction, the same order
                                        // as for the block reference itself.
                                        br.AttributeCollection.AppendAttribute(ar);
                                        trans.AddNewlyCreatedDBObject(ar, true);
                                    }
                                }
                            }
                        }
                        catch (Exception exc)
                        {
                            // Because the block reference is appended before its attributes, an
                            // accumulated error while building attributes leaves that reference in
                            // the drawing with only the attributes added so far.
                            HandleException(exc);
                        }
                    }

                    //If accumulating errors, append to my own collection
                    if (AccumulateExceptions)
                    {
                        // The parser's own collected errors are merged only when the loop finishes
                        // normally.
                        this.exceptions.AddRange(parser.Exceptions);
                    }
                }
                finally
                {
                    trans.Commit();
                }
            }

            // Reports whether any row was read, not how many blocks were created.
            return isSuccess;
        }
    }
}
