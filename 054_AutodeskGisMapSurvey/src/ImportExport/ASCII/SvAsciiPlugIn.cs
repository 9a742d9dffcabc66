/*
 * Implements the ASCII import plug-in. On its first read, SupportedFormats builds a fixed table of
 * twenty-one import formats, each an SvIoFormatAscii carrying a ParserConfig. Import checks that
 * the chosen format is such an import format with a config, then hands the writer, config and file
 * name to an AsciiImportProcessor and returns its result. ImportPreview builds a PreviewDataReader
 * from the same config. Export reports an error on every path, and GetFileMeasures always returns
 * false with null outputs. Errors pass through HandleException, which either collects them in the
 * list Exceptions returns or throws them at once, as AccumulateExceptions decides.
 */
using System;
using System.Data;
using System.Collections;
using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.Survey.ImportExport.ASCII
{
    /// <summary>
    /// Keeps three pieces of state across calls: the format array, built once and then reused; the
    /// error list, which each Import empties and refills; and the flag that chooses between
    /// collecting and throwing. The flag is read when each error occurs and is copied into the
    /// processor when Import starts, so it must be set before the call it should govern.
    /// </summary>
    class SvAsciiPlugIn : ISvImportExportHandler
    {
        /// <summary>
        /// Generates all supported formats
        /// If you have formats of your own then create them here
        /// </summary>
        void GenerateFormats()
        {
            // Untyped list that gathers the formats in the order the blocks below run. That order
            // is kept when the list is copied into the formats field, so it is the order
            // SupportedFormats hands out, with DNEZC first and AUF last.
            ArrayList localFormats = new ArrayList();
            // Reused for every block; each block assigns a new object before its Add, so the list
            // never holds the same format twice.
            SvIoFormatAscii format = null;
            // Five localized strings in one array. Every format except NEZC, NEZS and AUF gets
            // this very array as its Formats value. SvIoFormat's setter stores the reference it is
            // given, so those eighteen formats share one array, and a change to an element made
            // through any of them shows in all.
            string[] AsciiFileTypesDec = {  Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                ("AsciiTextImportFormat"),
                                            Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                ("AsciiPntImportFormat"),
                                            Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                ("AsciiPrnImportFormat"),
                                            Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                ("AsciiCvsImportFormat"),
                                            Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                ("AsciiXyzImportFormat")};
            
            #region DNEZC Format

            // Each block builds one import format the same way: Key "ASCII", preview on, the
            // shared title, and a ParserConfig made from a char, a column type array and a
            // five-entry index array. In every block but AUF, the char is ',' when the name ends
            // in C and ' ' when it ends in S. The type array has one entry per other letter,
            // string for P or D and double for N, E or Z. The five entries give, in order, the
            // zero-based place of E, N, Z, P and D in the name, or -1 when that letter is absent.
            // Here D0 N1 E2 Z3 gives {2, 1, 3, -1, 0}.
            format = new SvIoFormatAscii("DNEZC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiDnezcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiDnezcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double) },
                                                                    new int[] { 2, 1, 3, -1, 0 });
            // Appending right after each block matters because the next block reassigns format.
            // DNEZC lands at index 0, and each further Add takes the next index, up to 20 for AUF.
            localFormats.Add(format);
            #endregion //DNEZ
            #region DNEZS Format
            // Same type array and index array {2, 1, 3, -1, 0} as DNEZC, with ' ' in place of ','.
            // As in every C/S pair here, the two differ only in that char and in their name and
            // text keys; the Info and Description keys swap a final c for an s.
            format = new SvIoFormatAscii("DNEZS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiDnezsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiDnezsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double) },
                                                                    new int[] { 2, 1, 3, -1, 0 });
            localFormats.Add(format);
            #endregion //DNEZS
            #region ENZC Format
            // Three double columns and no P or D letter: E at 0, N at 1 and Z at 2 give the
            // identity order {0, 1, 2, -1, -1}, with both trailing entries -1. The type array has
            // three entries, so the largest non-negative index, 2, still falls inside it.
            format = new SvIoFormatAscii("ENZC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double) },
                                                                    new int[] { 0, 1, 2, -1, -1 });
            localFormats.Add(format);
            #endregion //ENZC

            #region ENZS Format
            // Space-separated twin of ENZC, with the same three double columns and the same {0, 1,
            // 2, -1, -1}. It shares the five-string Formats array with every ENZ and DNEZ variant.
            format = new SvIoFormatAscii("ENZS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double) },
                                                                    new int[] { 0, 1, 2, -1, -1 });
            localFormats.Add(format);
            #endregion //ENZS
            #region ENZDC Format
            // Adds a fourth, string column after the three doubles. D is letter 3, so the last
            // entry becomes 3 while the P entry stays -1, giving {0, 1, 2, -1, 3}. The string type
            // at position 3 of the type array is the one that entry points at.
            format = new SvIoFormatAscii("ENZDC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzdcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzdcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double), typeof(string) },
                                                                    new int[] { 0, 1, 2, -1, 3 });
            localFormats.Add(format);
            #endregion //ENZDC
            #region ENZDS Format
            // Space twin of ENZDC with the same {0, 1, 2, -1, 3}. The comma after the last
            // initializer member is allowed by C# and changes nothing.
            format = new SvIoFormatAscii("ENZDS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzdsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiEnzdsImportFormatDesc"),
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double), typeof(string) },
                                                                    new int[] { 0, 1, 2, -1, 3 });
            localFormats.Add(format);
            #endregion //ENZDS

            #region NEZC Format
            // Unlike the formats before it, Formats here gets its own one-element array from the
            // AsciiNezImportFormat string rather than the shared five-string array. N0 E1 Z2 swaps
            // the first two entries of the ENZ order, giving {1, 0, 2, -1, -1}.
            format = new SvIoFormatAscii("NEZC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezcImportFormatName"),
                                                                    Formats = new string[] {  Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezImportFormat") },
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double) },
                                                                    new int[] { 1, 0, 2, -1, -1 });
            localFormats.Add(format);
            #endregion //NEZC
            #region NEZS Format
            // Same one-string Formats and {1, 0, 2, -1, -1} as NEZC, with the ' ' char. Its
            // Formats array is a separate object from NEZC's, since each initializer creates its
            // own.
            format = new SvIoFormatAscii("NEZS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezsImportFormatName"),
                                                                    Formats = new string[] {  Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezImportFormat") },
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double) },
                                                                    new int[] { 1, 0, 2, -1, -1 });
            localFormats.Add(format);
            #endregion //NEZS
            #region NEZDC Format
            // Goes back to the shared five-string Formats array, though NEZC and NEZS do not use
            // it. The columns N0 E1 Z2 D3 give {1, 0, 2, -1, 3}: the NEZ order plus D at 3.
            format = new SvIoFormatAscii("NEZDC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezdcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezdcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double), typeof(string) },
                                                                    new int[] { 1, 0, 2, -1, 3 });
            localFormats.Add(format);
            #endregion //NEZDC
            #region NEZDS Format
            // Space twin of NEZDC with {1, 0, 2, -1, 3}. Its types, three doubles then a string,
            // match ENZDS's. Only the order of E and N differs between the two families, so just
            // the first two entries trade places.
            format = new SvIoFormatAscii("NEZDS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezdsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiNezdsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(double), typeof(double),
                                                                                 typeof(double), typeof(string) },
                                                                    new int[] { 1, 0, 2, -1, 3 });
            localFormats.Add(format);
            #endregion //NEZDS
            #region PENZC Format
            // First block with a P letter. P sits at column 0 and is typed string, so the fourth
            // entry becomes 0, and E, N and Z shift to 1, 2 and 3, giving {1, 2, 3, 0, -1}.
            format = new SvIoFormatAscii("PENZC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double) },
                                                                    new int[] { 1, 2, 3, 0, -1 });
            localFormats.Add(format);
            #endregion //PENZC
            #region PENZS Format
            // Space twin of PENZC. Compared with PNEZ, only the E and N letters swap places, so
            // the first two entries swap: {1, 2, ...} here versus {2, 1, ...} there, while Z at 3
            // and P at 0 stay put.
            format = new SvIoFormatAscii("PENZS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double) },
                                                                    new int[] { 1, 2, 3, 0, -1 });
            localFormats.Add(format);
            #endregion //PENZS
            #region PENZDC Format
            // Five columns with a string at each end: P0 E1 N2 Z3 D4 gives {1, 2, 3, 0, 4}. This
            // is one of the patterns with no -1 entry, together with PNEZD and AUF.
            format = new SvIoFormatAscii("PENZDC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzdcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzdcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double),
                                                                                 typeof(string) },
                                                                    new int[] { 1, 2, 3, 0, 4 });
            localFormats.Add(format);
            #endregion //PENZDC
            #region PENZDS Format
            // Space twin of PENZDC. With five columns the type array is a string, three doubles
            // and a string, and each index from 0 to 4 appears exactly once in {1, 2, 3, 0, 4}.
            format = new SvIoFormatAscii("PENZDS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzdsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPenzdsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double),
                                                                                 typeof(string) },
                                                                    new int[] { 1, 2, 3, 0, 4 });
            localFormats.Add(format);
            #endregion //PENZDS

            #region PNEC Format
            // PNEC and PNES are the only formats here without a Z letter. The three columns P0 N1
            // E2 give {2, 1, -1, 0, -1}, so the third entry, the Z place, is -1 as well as the D
            // place, and the type array has just three entries.
            format = new SvIoFormatAscii("PNEC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnecImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnecImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double) },
                                                                    new int[] { 2, 1, -1, 0, -1 });
            localFormats.Add(format);
            #endregion //PNEC
            #region PNES Format
            // Space twin of PNEC. Its two double columns sit at 1 and 2, which the first two
            // entries, 2 and 1, point at, while the P entry points at the string at 0.
            format = new SvIoFormatAscii("PNES", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnesImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnesImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double) },
                                                                    new int[] { 2, 1, -1, 0, -1 });
            localFormats.Add(format);
            #endregion //PNES
            #region PNEZC Format
            // P0 N1 E2 Z3 gives {2, 1, 3, 0, -1}. This is the PNE pattern with the Z entry's -1
            // replaced by 3, and a fourth, double column added at the end of the type array.
            format = new SvIoFormatAscii("PNEZC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double) },
                                                                    new int[] { 2, 1, 3, 0, -1 });
            localFormats.Add(format);
            #endregion //PNEZC
            #region PNEZS Format
            // Space twin of PNEZC, with the same four columns and {2, 1, 3, 0, -1}.
            format = new SvIoFormatAscii("PNEZS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double) },
                                                                    new int[] { 2, 1, 3, 0, -1 });
            localFormats.Add(format);
            #endregion //PNEZS
            #region PNEZDC Format
            // Adding D as a fifth, string column fills the last -1 of PNEZ with 4, giving {2, 1,
            // 3, 0, 4}. The AUF block below repeats this same config.
            format = new SvIoFormatAscii("PNEZDC", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezdcImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezdcImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double),
                                                                                 typeof(string) },
                                                                    new int[] { 2, 1, 3, 0, 4 });
            localFormats.Add(format);
            #endregion //PNEZDC
            #region PNEZDS Format
            // Space twin of PNEZDC, with the same five columns and {2, 1, 3, 0, 4}.
            format = new SvIoFormatAscii("PNEZDS", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezdsImportFormatName"),
                                                                    Formats = AsciiFileTypesDec,
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiPnezdsImportFormatDesc")
                                                                    };
            //decimal
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(' ',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double),
                                                                                 typeof(string) },
                                                                    new int[] { 2, 1, 3, 0, 4 });
            localFormats.Add(format);
            #endregion //PNEZDS

            #region AUTODESK Format
            // The name does not follow the letter scheme, but the char ',', the type array
            // (string, three doubles, string) and {2, 1, 3, 0, 4} all equal PNEZDC's. Only the
            // name, the text keys and Formats differ; Formats is a one-element array from
            // AsciiAufImportFormat.
            format = new SvIoFormatAscii("AUF", SvIoOperationType.Import) {  Key = "ASCII", 
                                                                    SupportsPreview = true,
                                                                    Info = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiAutodeskImportFormatName"),
                                                                    Formats = new string[] { 
                                                                        Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiAufImportFormat")},
                                                                    Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiImportPointFileTitle"),
                                                                    Description = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                                                        ("AsciiAutodeskImportFormatDesc")
                                                                    };
            //Autodesk
            (format as SvIoFormatAscii).ParserConfig = new ParserConfig(',',
                                                                    new Type[] { typeof(string), typeof(double),
                                                                                 typeof(double), typeof(double),
                                                                                 typeof(string) },
                                                                    new int[] { 2, 1, 3, 0, 4 });
            // Added last, so it is the final entry, index 20, of the array SupportedFormats
            // returns.
            localFormats.Add(format);
            #endregion //Autodesk
            

            // Copies the list into a typed array. length counts up from 0 and ends at
            // localFormats.Count, 21 here, so every slot is filled in the list's order.
            int length = 0;
            // Assigning the field here makes formats non-null, which stops SupportedFormats from
            // calling this method again.
            formats = new ISvIoFormat[localFormats.Count];
            foreach (ISvIoFormat f in localFormats)
            {
                formats[length++] = f;
            }
        }
        /// <summary>
        /// The AccumulateExceptions property.
        /// true then the process must continued and accumulate the exceptions,
        /// false then the on first exception the process can be stopped.
        /// </summary>
        public bool AccumulateExceptions
        {
            get
            {
                return accumulateExceptions;
            }
            // Read by HandleException on each call and copied into the processor when Import
            // starts, so a change takes effect at the next error or the next Import.
            set
            {
                accumulateExceptions = value;
            }
        }

        /// <summary>
        /// Get the exceptions occured during the last process.
        /// Clear after the execution of the import or export.
        /// </summary>
        public Exception[] Exceptions
        {
            // ArrayList.ToArray builds a new Exception[] on every read, so callers get a snapshot.
            // Errors added by a later Import don't appear in an array already returned, and with
            // nothing recorded the array is empty rather than null.
            get { return (exceptions.ToArray(typeof(Exception)) as Exception[]); }
        }

        /// <summary>
        /// Handles the exception
        /// If the accumulateExceptions is false then the exception is thrown imediately
        /// else the exception is added in the list.
        /// </summary>
        /// <param name="exc"></param>
        public void HandleException(Exception exc)
        {
            // With the default false, every validation error in Import and Export becomes a throw
            // instead of a false return, so callers in that mode must catch.
            if (accumulateExceptions)
            {
                // Collected errors stay in the list until the next Import clears it.
                exceptions.Add(exc);
            }
            else
            {
                // Throws the given object itself, so the caller receives the very exception built
                // by the failing check.
                throw exc;
            }
        }

        /// <summary>
        /// Imports from fileName.
        /// </summary>
        /// <param name="handler"></param>
        /// <param name="fileName"></param>
        /// <param name="format"></param>
        /// <returns></returns>
        public bool Import(SvObjectWriter handler, string fileName, ISvIoFormat format)
        {
            SvAsciiWaypoint Wpt = new SvAsciiWaypoint();
            Wpt.WpReached();
            // as yields null for any format that isn't an SvIoFormatAscii, including a null
            // format; the check below turns that into a reported error.
            SvIoFormatAscii asciiFormat = format as SvIoFormatAscii;
            // Clearing before validation means even a rejected call leaves only its own error in
            // the list, not those of an earlier Import.
            exceptions.Clear();
            // Any operation type except Export and Unknown passes; every format built above has
            // type Import. When asciiFormat is null, || stops before format.IoOperationType is
            // read, so a null format is never dereferenced.
            if (asciiFormat == null || format.IoOperationType == SvIoOperationType.Export
                || format.IoOperationType == SvIoOperationType.Unknown)
            {
                HandleException(new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                ("ExclExportInvalidType")));
                // Reached only in collect mode; otherwise HandleException has already thrown.
                return false;
            }

            ParserConfig config = asciiFormat.ParserConfig;
            // Uses the same message as a wrong format, so the error text alone doesn't tell which
            // check failed. fileName is not checked here and goes to the processor as given.
            if (config == null || handler == null)
            {
                HandleException(new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                ("ExclExportInvalidType")));
                return false;
            }

            /*
             * use an import processor and execute it
             */
            bool success = false;
            {
                // Built outside the try, so if construction throws there is nothing to reset and
                // the exception goes straight to the caller.
                AsciiImportProcessor processor = new AsciiImportProcessor(handler, config, fileName);
                try
                {
                    // Passes the plug-in's current mode on, so the processor is told to collect or
                    // throw the same way the plug-in does.
                    processor.AccumulateExceptions = accumulateExceptions;
                    // The cancel handler comes from the format object, so whoever set
                    // format.CancelHandler can cancel this run.
                    processor.CancelHandler = format.CancelHandler;
                    // The two nulls fill the name and object arguments. The third is the same list
                    // Exceptions reads, so any errors the processor adds to it show up there.
                    success = processor.RunProcess(null, null, exceptions);
                }
                finally
                {
                    // Runs even when RunProcess throws, so the processor never holds the format's
                    // cancel handler after Import returns or throws.
                    processor.CancelHandler = null;
                }
            }
            
            
            // false can come from the processor as well as from the checks above; in collect mode,
            // Exceptions then holds what was recorded.
            return success;
        }

        /// <summary>
        /// Builds a reader for preview without touching the error list or the mode. Bad input
        /// always throws here, whatever AccumulateExceptions is. The format is checked as in
        /// Import, but the file name is not checked and goes to PreviewDataReader as given.
        /// </summary>
        public IPreviewDataReader ImportPreview(string fileName, ISvIoFormat format)
        {
            SvIoFormatAscii asciiFormat = format as SvIoFormatAscii;
            if (asciiFormat == null || format.IoOperationType == SvIoOperationType.Export
                || format.IoOperationType == SvIoOperationType.Unknown)
            {
                // Thrown directly rather than through HandleException, so collect mode does not
                // apply and Exceptions is left unchanged.
                throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                ("ExclExportInvalidType"));
            }

            ParserConfig config = asciiFormat.ParserConfig;
            if (config == null)
            {
                throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                ("ExclExportInvalidType"));
            }

            // Each call returns a new reader built from the format's ParserConfig, the same object
            // Import would pass to the processor.
            return new PreviewDataReader(config, fileName);
        }

        /// <summary>
        /// Exports to the fileName
        /// </summary>
        /// <param name="handler"></param>
        /// <param name="format"></param>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public bool Export(SvObjectReader handler, string fileName, ISvIoFormat format)
        {
            // Every path through Export ends in HandleException with ExclExportInvalidType and a
            // false return, or a throw when not collecting. All formats from GenerateFormats have
            // type Import, so they already fail this first check.
            SvIoFormatAscii asciiFormat = format as SvIoFormatAscii;
            if (asciiFormat == null || format.IoOperationType == SvIoOperationType.Import
                || format.IoOperationType == SvIoOperationType.Unknown)
            {
                HandleException(new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                ("ExclExportInvalidType")));
                return false;
            }

            ParserConfig config = asciiFormat.ParserConfig;
            if (config == null || handler == null)
            {
                HandleException(new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                                ("ExclExportInvalidType")));
                return false;
            }

            // Even with an export-type ASCII format, a config and a reader, this last call reports
            // the same error, so this method writes no file.
            HandleException(new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString
                            ("ExclExportInvalidType")));
            return false;
        }

        #region ISvIoJob Members
        /// <summary>
        /// Fills in neither value: for any file and format, both refs come back null and the result
        /// is false, so callers get no units or coordinate system from this plug-in.
        /// </summary>
        public bool GetFileMeasures(string fileName, ISvIoFormat format, ref SvUnits units, ref SvCoordinateSystem coordSys)
        {
            units = null;
            coordSys = null;
            return false;
        }
        #endregion

        #region ISvIoJob Members

        public ISvIoFormat[] SupportedFormats
        {
            get
            {
                // Built lazily on the first read. Later reads return the same array object, so
                // changing an element changes what every caller sees.
                if (formats == null)
                    GenerateFormats();
                return formats;
            }
        }
        #endregion
        #region Fields

        /// <summary>
        /// One list reused by every Import; it is created with the plug-in and only cleared, never
        /// replaced.
        /// </summary>
        private ArrayList exceptions = new ArrayList();
        /// <summary>
        /// false, so errors throw unless a caller opts in to collecting them.
        /// </summary>
        private bool accumulateExceptions = false;
        /// <summary>
        /// null marks the table as not yet built, which is what SupportedFormats tests.
        /// </summary>
        private ISvIoFormat[] formats = null;

        #endregion
    }
}
