/*
 * Reads delimited text rows through an AsciiParser and turns each row into a survey point sent to
 * the SvObjectWriter. The constructor builds the parser from the ParserConfig separator, comment
 * character and expected types. RunProcess loops ReadNext and GetRow until the parser reports the
 * end. Each row is wrapped as an AsciiPoint mapped by IndexProps and copied into a point opened
 * with StartObject and closed with EndElement. Errors either abort the run or, when accumulating,
 * go into the caller's list, followed at the end by the parser's own exceptions.
 */
using System;
using System.Collections;

using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Shared.AsciiImport;
using static Autodesk.Gis.Map.Survey.ImportExport.Utils.SvObjectLoader;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;


namespace Autodesk.Gis.Map.Survey.ImportExport.ASCII
{
    class AsciiImportProcessor : BaseImportExportProcessor
    {
        AsciiParser parser=null;
        ParserConfig parserConfig = null;

        public AsciiImportProcessor(SvObjectWriter handler, ParserConfig parserConfig, String fileName) 
        {
            this.parserConfig = parserConfig;
            this.WriteHandler = handler;
            parser = new AsciiParser(parserConfig.SeparatorChar, parserConfig.CommentChar, parserConfig.ExpectedTypes);
            parser.FileName = fileName;
            // The flag's current value is copied here, so the parser keeps whatever setting the
            // processor had at construction.
            parser.AccumulateExceptions = this.AccumulateExceptions;

        }

        public AsciiParser Parser
        {
            get { return parser; }
        }

        public override string CancelExceptionIdResource { get { return "ExcImportOperationCanceled"; } }

        /// <summary>
        /// Returns true once any ReadNext succeeds, even if that row was null or failed to write;
        /// returns false if WriteHandler is null or no line was read.
        /// </summary>
        public override Boolean RunProcess(String name, Object objToProcess, ArrayList exceptions)
        {
            bool isPointprocessed = false;
            if (WriteHandler == null)
                return isPointprocessed;

            bool isContinue=true;
            while (isContinue)
            {
                this.CheckThrowOperationCancelled();
                 
                //Read the next line in the parser
                try
                {
                    isContinue = parser.ReadNext();
                }
                catch (System.Exception ex)
                {
                    // Cancellation always propagates, whether or not exceptions are being
                    // accumulated.
                    if (this.IsOperationCanceled)
                        throw ex;
                    if (this.AccumulateExceptions == true)
                    {
                        exceptions.Add(ex);
                        // Resetting to true keeps a failed read from ending the loop; continue
                        // skips GetRow and goes straight to the next ReadNext.
                        isContinue = true;
                        continue;
                    }
                    else
                        throw ex;
                }



                if (isContinue == false)
                    break;

                isPointprocessed = true;
                //Get the values of the coloumns scanned in the last iteration
                Object[] propValues = parser.GetRow();
                //We have columns scanned
                if (propValues != null)
                {
                    try
                    {
                        //Start to create a point
                        SurveyIoObject pt = WriteHandler.StartObject(SurveyObjectType.Point);
                        AsciiPoint ap = new AsciiPoint(propValues, parserConfig.IndexProps);
                        //Fill the created point with the values
                        SurveyObjectUpdater.UpdateFromTo(ap, pt);
                        //end the iteration
                        WriteHandler.EndElement();
                    }
                    catch (System.Exception ex)
                    {
                        if (this.IsOperationCanceled)
                            throw ex;
                        if (this.AccumulateExceptions == true)
                            exceptions.Add(ex);
                        else
                            throw ex;
                    }
                }
            }

            // The parser's exceptions are appended after all the processor's own entries.
            if (this.AccumulateExceptions == true)
                exceptions.AddRange(parser.Exceptions);


            return isPointprocessed;
        }
    }
}
