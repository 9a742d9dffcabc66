/*
 * Lazily finds a factory in the assembly loaded by name and exposes its object creator and updater
 * to the import and export processors. The factory is a public type implementing
 * IFactoryBaseObjectGenerator with a parameterless constructor. Both public properties go through
 * Factory, so the first access to either triggers the search and later accesses reuse the result.
 * If the assembly or a suitable type is not found, errors are swallowed, both properties return
 * null, and the search is repeated on the next access.
 */
using System;

using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using Autodesk.Gis.Map.Survey;
using System.Reflection;

namespace Autodesk.Gis.Map.Survey.ImportExport.Utils
{
    /// <summary>
    /// Handles the dyanmic creation of survey objects.
    /// </summary>
    internal class SvObjectLoader
    {
        /// <summary>
        /// Cached factory; null means none has been created yet.
        /// </summary>
        static private IFactoryBaseObjectGenerator surveyFactory = null;
        static private IImportExportObjectCreator Creator;
        static private IObjectUpdater Updater;

        private SvObjectLoader() { }

        static public IImportExportObjectCreator SurveyObjectCreator
        {
            get
            {
                if (Factory == null)
                {
                    return null;
                }
                return Creator;
            }
        }

        static public IObjectUpdater SurveyObjectUpdater
        {
            get
            {
                if (Factory == null)
                {
                    return null;
                }
                return Updater;
            }
        }
        
        static private IFactoryBaseObjectGenerator Factory 
        {
            get
            {
                if (surveyFactory == null)
                {
                    try
                    {
                        Assembly assembly = Assembly.Load("Autodesk.Gis.Map.Survey.Extension");
                        if (assembly != null)
                        {
                            //Find the class the implements a IFactoryBaseObjectGenerator

                            Type[] types = assembly.GetTypes();
                            
                            object obj;
                            ConstructorInfo info;

                            foreach (Type type in types)
                            {
                                if (type.IsPublic && (type.Attributes | TypeAttributes.Abstract) != TypeAttributes.Abstract)
                                { 
                                    // The interface is matched by its simple name with case
                                    // ignored.
                                    obj = type.GetInterface(typeof(IFactoryBaseObjectGenerator).Name, true);

                                    if (obj != null)
                                    { 
                                        try
                                        {
                                            // Types without a public parameterless constructor are
                                            // skipped, and an exception from a constructor is
                                            // swallowed so the scan continues.
                                            info = type.GetConstructor(new Type[] { });
                                            if (info != null)
                                            {
                                                // The loop does not stop after a match, so a later
                                                // matching type replaces an earlier one.
                                                surveyFactory = info.Invoke(null) as IFactoryBaseObjectGenerator;
                                                if (surveyFactory != null)
                                                {
                                                    // If ObjectGenerator is not an
                                                    // IImportExportObjectCreator, Creator becomes null
                                                    // even though a factory exists, so
                                                    // SurveyObjectCreator can return null after a
                                                    // successful load.
                                                    Creator = surveyFactory.ObjectGenerator as IImportExportObjectCreator;
                                                    Updater = surveyFactory.ObjectUpdater;
                                                }    
                                            }
                                        }
                                        catch (Exception) { }
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // if any exceptions occur it prob means the class wasn't found
                        // so return null.
                    }
                }
                return surveyFactory;
            }
        }     
    }
}
