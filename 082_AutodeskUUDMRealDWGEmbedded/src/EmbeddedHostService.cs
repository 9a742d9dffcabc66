/*
 * Starts the RealDWG runtime once per process so the reader and writer can open drawings.
 * Initialize briefly hooks assembly resolution so that reading the base type of the nested Service
 * class loads acdbmgd from a RealDWG subfolder. It then prepends that assembly's folder to PATH
 * while Service is constructed, and restores PATH afterwards. Service is the host object, and its
 * constructor performs the runtime initialization.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.UUDM.RealDWGEmbedded {
    using Exception = System.Exception;

    internal static class EmbeddedHostService {
		private static object lockObject = new object();
        /// <summary>
        /// Set only after the Service constructor succeeds, so a failed attempt leaves later calls
        /// free to try again.
        /// </summary>
        private static bool initialized;

		[MethodImpl(MethodImplOptions.Synchronized)]
		internal static void Initialize() {
            lock (lockObject) {
                if (!initialized) {
                    AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(AssemblyResolve);

                    Type serviceType;
                    Type baseService;

                    try {
                        // Reading BaseType makes the CLR resolve acdbmgd, so the handler must be
                        // subscribed at this point; the finally removes it right after this step.
                        serviceType = typeof(EmbeddedHostService).GetNestedType("Service", BindingFlags.NonPublic);

                        baseService = serviceType.BaseType;
                    }

                    finally {
                        AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(AssemblyResolve);
                    }

                    String path = Environment.GetEnvironmentVariable("PATH");
    
                    try {
                        Assembly assembly = baseService.Assembly;
                        Uri assemblyCodeBase = new Uri(assembly.CodeBase);

                        if(assemblyCodeBase.IsFile) {
                            DirectoryInfo parentFolder = new FileInfo(assemblyCodeBase.LocalPath).Directory;
                        
							// Prepending the folder of the loaded acdbmgd lets its native
							// dependencies be found while the runtime starts; the finally below
							// restores the original PATH even on failure.
							Environment.SetEnvironmentVariable("PATH", String.Format("{0};{1}", parentFolder.FullName, path));
                        }

						ConstructorInfo constructorInfo = serviceType.GetConstructor(Type.EmptyTypes);

#pragma warning disable 618
						constructorInfo.Invoke(null);
#pragma warning restore 618
					}

                    finally {
                        Environment.SetEnvironmentVariable("PATH", path);
                    }

                    initialized = true;
                }
            }
        }

        private static Assembly AssemblyResolve(object sender, ResolveEventArgs args) {
            // Only acdbmgd is redirected; any other name returns null so normal resolution
            // continues.
            if (args.Name.StartsWith("acdbmgd,", StringComparison.OrdinalIgnoreCase)) {
                Assembly assembly = typeof(EmbeddedHostService).Assembly;
                Uri assemblyCodeBase = new Uri(assembly.CodeBase);

                if(assemblyCodeBase.IsFile) {
                    DirectoryInfo parent = new FileInfo(assemblyCodeBase.LocalPath).Directory;
                    // The managed RealDWG assembly is expected in a RealDWG subfolder beside this
                    // assembly's file.
                    String subAssembly = Path.Combine(parent.FullName, "RealDWG\\acdbmgd.dll");
                    Assembly reference = Assembly.LoadFrom(subAssembly);

                    if (!ReferenceEquals(null, reference)) {
                        return reference;
                    }
                }
            }

            return null;
        }

        [System.Reflection.Obfuscation(Exclude = true)]
        private class Service : HostApplicationServices {
            public Service() 
                : base() {
                    Autodesk.AutoCAD.Runtime.RuntimeSystem.Initialize(this, 1033);
            }

            /// <summary>
            /// Returning null means the host locates no support files for the database.
            /// </summary>
            public override string FindFile(string fileName, Database database, FindFileHint hint) {
                return null;
            }
        }
    }
}
