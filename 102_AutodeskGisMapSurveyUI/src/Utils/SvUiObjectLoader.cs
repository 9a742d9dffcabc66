/*
 * Lazily finds an IUiExposeObjectCreator. It loads the assembly Autodesk.Gis.Map.Survey.Extension,
 * instantiates its public non-abstract types that implement IFactoryBaseObjectGenerator, and
 * caches the generator's ObjectGenerator.
 */
using System;
using System.Reflection;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// This is helper class to get the Ui expose object from Extension
    /// </summary>
    internal class SvUiObjectLoader
    {
        /// <summary>
        /// The cached result. While it stays null, every read of UiExposeObjectCreator repeats the
        /// whole search.
        /// </summary>
        private static IUiExposeObjectCreator Creator;

        /// <summary>
        /// The private constructor leaves only static access.
        /// </summary>
        private SvUiObjectLoader()
        { 
        }

        /// <summary>
        /// Gets the survey Ui exposed object
        /// </summary>
        /// <value>The object.</value>
        public static IUiExposeObjectCreator UiExposeObjectCreator
        {
            get
            {
                // The loop does not stop on success. Every matching type with a public
                // parameterless constructor is created, and each one's ObjectGenerator overwrites
                // Creator, so a later generator that is not an IUiExposeObjectCreator sets Creator
                // back to null.
                if (Creator == null)
                {
                    // If the assembly fails to load or its types cannot be read, the exception is
                    // swallowed and null is returned.
                    try
                    {
                        Assembly assm = Assembly.Load("Autodesk.Gis.Map.Survey.Extension");
                        if (assm != null)
                        {
                            // There can be only one non-abstract type that implements the following interfaces.                    
                            Type[] types = assm.GetTypes();
                            object interfaceToken;
                            ConstructorInfo cInfo;
                            IFactoryBaseObjectGenerator generator;
                            foreach (Type type in types)
                            {
                                if (type.IsPublic && (type.Attributes & TypeAttributes.Abstract) != TypeAttributes.Abstract)
                                {
                                    // The interface is matched by simple name, ignoring case, not
                                    // by exact type identity.
                                    interfaceToken = type.GetInterface(typeof(IFactoryBaseObjectGenerator).Name, true);
                                    if (interfaceToken != null)
                                    {
                                        // A failure while creating one type is swallowed, so the
                                        // scan goes on with the next type.
                                        try
                                        {
                                            cInfo = type.GetConstructor(Type.EmptyTypes);
                                            if (cInfo != null)
                                            {
                                                generator = cInfo.Invoke(null) as IFactoryBaseObjectGenerator;
                                                if (generator != null)
                                                {
                                                    Creator = generator.ObjectGenerator as IUiExposeObjectCreator;
                                                }
                                            }
                                        }
                                        catch (System.Exception)
                                        { }
                                    }
                                }
                            }
                        }
                    }
                    catch (System.Exception)
                    { }
                }

                return Creator;
            }
        }
    }
}
