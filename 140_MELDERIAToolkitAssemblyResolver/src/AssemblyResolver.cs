/*
 * Hooks the current AppDomain's load and resolve events so that assemblies the runtime cannot find
 * are looked for in a thread-safe set of registered directories and loaded from there.
 * ResolveAssembly first reuses a matching assembly already in the domain. It sends ".resources"
 * requests to a culture-subfolder search, and otherwise probes each directory for Name.dll. Both
 * searches test each candidate with CheckAssembly, which compares name, minimum version, culture
 * and public key token. Progress and failures are reported only through the Log and LogError
 * events, and Dispose unhooks the handlers and empties the directory set.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Reflection;

namespace MELDERIA.Toolkit.AssemblyResolver
{
	public class AssemblyResolver : IDisposable
	{
		/// <summary>
		/// Shared instance; constructing any instance, this one included, subscribes its own
		/// handlers to the AppDomain events, so each extra instance adds another set.
		/// </summary>
		public static AssemblyResolver Instance { get; } = new AssemblyResolver();
		public event EventHandler<LogEventArgs> Log;
		public event EventHandler<LogErrorEventArgs> LogError;
		/// <summary>
		/// Used as a concurrent set keyed by full directory path, with the value always 0, so
		/// duplicates are ignored and resolve callbacks on other threads can enumerate it.
		/// </summary>
		private readonly ConcurrentDictionary<string, byte> _assemblyDirectories = new ConcurrentDictionary<string, byte>();

		public AssemblyResolver()
		{
            AppDomain.CurrentDomain.AssemblyLoad += LoadAssembly;
			AppDomain.CurrentDomain.AssemblyResolve += ResolveAssembly;
			AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve += ReflectionOnlyAssemblyResolve;
			AppDomain.CurrentDomain.TypeResolve += ResolveType;
        }

		[Obsolete("Use AddAssemblyDirectory(DirectoryInfo)")]
		public void AddAssemblyDirectory(string assemblyDirectory)
		{
			AddAssemblyDirectory(new DirectoryInfo(assemblyDirectory));
		}

		public void AddAssemblyDirectory(DirectoryInfo assemblyDirectory)
		{
			// Null is ignored, and keying on FullName makes relative and absolute forms of one
			// path count once; only a newly added path is logged.
			if (assemblyDirectory != null && _assemblyDirectories.TryAdd(assemblyDirectory.FullName, 0))
			{
				LogMessage("Added Directory: {0}", assemblyDirectory);
			}
		}

		private void LogErrorMessage(string message, Exception exception, params object[] args)
		{
			LogError?.Invoke(this, new LogErrorEventArgs(message, exception, args));
		}

		private void LogMessage(string message, params object[] args)
		{
			Log?.Invoke(this, new LogEventArgs(message, args));
		}

		[Obsolete("Use RemoveAssemblyDirectory(DirectoryInfo)")]
		public bool RemoveAssemblyDirectory(string assemblyDirectory)
		{
			return RemoveAssemblyDirectory(new DirectoryInfo(assemblyDirectory));
		}

		public bool RemoveAssemblyDirectory(DirectoryInfo assemblyDirectory)
		{
			if (assemblyDirectory != null && _assemblyDirectories.TryRemove(assemblyDirectory.FullName, out _))
			{
				LogMessage("Removed Directory: {0}", assemblyDirectory);
				return true;
			}
			return false;
		}

		private void LoadAssembly(object sender, AssemblyLoadEventArgs args)
		{
			// Dynamic assemblies have no file location, so an empty string is logged in place of a
			// directory.
			string location = args.LoadedAssembly.IsDynamic ? string.Empty : args.LoadedAssembly.Location;
			LogMessage("Loaded " + args.LoadedAssembly.FullName + " from " + (string.IsNullOrEmpty(location) ? location : Path.GetDirectoryName(location)) + ".");
		}

		private Assembly ResolveAssembly(object sender, ResolveEventArgs args)
		{
			AssemblyName toResolve = new AssemblyName(args.Name);
			try
			{
				// Matching goes through CheckAssembly, so an already loaded higher version
				// satisfies a request for a lower one.
				Assembly loadedAssembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => CheckAssembly(toResolve, a.GetName()));
				if (loadedAssembly != null)
				{
					LogMessage($"Requested Assembly '{toResolve}' already loaded into AppDomain.");
					return loadedAssembly;
				}

				// Satellite resource assemblies sit in culture subfolders, so they take a separate
				// search.
				if (toResolve.Name.EndsWith(".resources"))
					return ResolveResourceAssembly(toResolve);

				foreach (string a in _assemblyDirectories.Keys)
				{
					// For a request for Foo and directory C:\libs, this probes C:\libs\Foo.dll;
					// the first directory whose file passes CheckAssembly wins.
					FileInfo resolvedAssembly = new FileInfo(Path.Combine(a, toResolve.Name + ".dll"));
					if (CheckAssembly(toResolve, resolvedAssembly))
					{
                        return Assembly.LoadFrom(resolvedAssembly.FullName);
					}
				}
				LogMessage($"Requested Assembly '{toResolve}' could not be found.");
				return null;
			}
			catch (Exception e)
			{
				// Any exception, such as a bad image when reading a candidate's name, is logged
				// and null returned so the runtime reports its own load failure.
				LogErrorMessage($"Error resolving requested Assembly '{toResolve}'", e);
				return null;
			}
		}

		private Assembly ResolveType(object sender, ResolveEventArgs args)
		{
			LogMessage("Resolving Type: " + args.Name);
			return null;
		}

		private Assembly ReflectionOnlyAssemblyResolve(object sender, ResolveEventArgs args)
		{
			LogMessage("Resolving Reflection-only: " + args.Name);
			return null;
		}

		private Assembly ResolveResourceAssembly(AssemblyName toResolve)
		{
			foreach (string dir in _assemblyDirectories.Keys)
			{
				// For culture en-US this probes dir\en-US\Name.dll and then dir\en\Name.dll,
				// finishing each directory before moving to the next.
				FileInfo resourceAssembly = new FileInfo(Path.Combine(dir, toResolve.CultureName, toResolve.Name + ".dll"));
				if (CheckAssembly(toResolve, resourceAssembly))
				{
                    return Assembly.LoadFrom(resourceAssembly.FullName);
				}

				//check for shared parent culture assembly (i.e. en is shared between en-AU and en-US)
				resourceAssembly = new FileInfo(Path.Combine(dir, toResolve.CultureInfo.Parent.ToString(), toResolve.Name + ".dll"));
				if (CheckAssembly(toResolve, resourceAssembly))
				{
                    return Assembly.LoadFrom(resourceAssembly.FullName);
				}
			}

			LogMessage($"Requested Resource Assembly '{toResolve}' could not be found.");
			return null;
		}

		private bool CheckAssembly(AssemblyName expected, FileInfo assemblyFile)
		{
			if (!assemblyFile.Exists)
				return false;
			return CheckAssembly(expected, AssemblyName.GetAssemblyName(assemblyFile.FullName));
		}

		private bool CheckAssembly(AssemblyName expected, AssemblyName actual)
		{
			if (expected.Name != actual.Name)
			{
                return false;
			}
			// Requested 1.2 accepts an actual 1.2 or 2.0 but rejects 1.1.
			if (expected.Version > actual.Version)
			{
                return false;
			}
			// Passes when the actual culture equals the requested culture or its parent, e.g.
			// requested en-US accepts en.
			if (expected.CultureInfo != null && (!(expected.CultureInfo.Name == actual.CultureInfo.Name) && !(expected.CultureInfo.Parent.Name == actual.CultureInfo.Name)))
			{
                return false;
			}
			byte[] expectedToken = expected.GetPublicKeyToken();
			// A token is only enforced when the request carries one; an unsigned candidate counts
			// as an empty token and so fails.
			if (expectedToken != null && !expectedToken.SequenceEqual(actual.GetPublicKeyToken() ?? new byte[0]))
			{
                return false;
			}

			return true;
		}

		public void Dispose()
		{
            // Removes the same four handlers the constructor added, after which the runtime no
            // longer calls this instance.
            AppDomain.CurrentDomain.AssemblyLoad -= LoadAssembly;
			AppDomain.CurrentDomain.AssemblyResolve -= ResolveAssembly;
			AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve -= ReflectionOnlyAssemblyResolve;
			AppDomain.CurrentDomain.TypeResolve -= ResolveType;
			_assemblyDirectories.Clear();
		}
	}
}
