using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Reflection;
using System.Security.Policy;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace Dravarel.MicroGDSHost {
	/// <summary>
	/// Defines methods that may be called remotely by MgdsJni to start AppDomains and threads per-document.
	/// </summary>
	/// <remarks>
	/// Despite being a concrete class that is meant to be instantiated remotely, this class stays
	/// in the MicroGDS application or application server primary AppDomain. It is loaded via
	/// <see cref="Assembly.UnsafeLoadFrom(string)"/>.
	/// </remarks>
	/// <seealso cref="Dravarel.MgdsImp.HostCommand"/>
	/// <seealso cref="Dravarel.MgdsImp.Session"/>
	internal class Host {
		#region runtime methodology

		// Used to track AppDomains and threads started by this host, so that they will be unloaded and
		// unwound when this host exits.
		private static Dictionary<int, HostedThingy> startedApplications;

		/// <summary>
		/// This is the quick approach that relies on cleaning up any messes itself, because only
		/// statically compiled classes should use it. This is called via reflection after loading
		/// MicroGDSHost.exe into the current AppDomain.
		/// </summary>
		private static int Bootstrap(string argument)
		{
			AppDomain misuseToGetMonitorButNoReferences = AppDomain.CurrentDomain;
			Thread t = new Thread(
				delegate()
				{
					// Immediately cough up a message and go away.
					MessageBox.Show(argument, "Bootstrap");
				});
			t.Name = "Bootstrap";
			t.Start();
			return t.ManagedThreadId;
		}

		/// <summary>
		/// Splits on single spaces, so two spaces in a row give an empty word, and a leading space
		/// gives an empty first word. Inside quotes a doubled quote becomes one quote character; an
		/// unclosed quote runs to the end of the line.
		/// </summary>
		private static IEnumerable<string> splitCommandline(string line) {
			StringBuilder word = new StringBuilder(line.Length);
			for (int i = 0; i < line.Length; i++) {
				char c = line[i];
				switch (c) {
					case ' ':
						yield return word.ToString();
						word.Length = 0;
						break;
					case '\"':
						i++;
						while (i < line.Length) {
							c = line[i];
							if ('"' == c) {
								if (i + 1 < line.Length && '"' == line[i + 1]) {
									word.Append(c);
									i++;
								} else {
									break;
								}
							} else {
								word.Append(c);
							}
							i++;
						}
						break;
					default:
						word.Append(c);
						break;
				}
			}
			// A trailing space has already yielded its word, so only a nonempty remainder is
			// returned here.
			if (0 != word.Length) {
				yield return word.ToString();
			}
		}

		/// <summary>
		/// Starts a new thread for an <see cref="AppDomain"/> that will eventually call a public static
		/// void Main(string[]) method using the given command line.
		/// </summary>
		/// <param name="argument">the whole command line</param>
		/// <returns>the identifier of the newly-created <see cref="AppDomain"/></returns>
		private static int StartApplication(string argument)
		{
			// The first word is the assembly path and the rest become Main's arguments; for
			// example "app.exe a b" runs app.exe with {"a", "b"}.
			List<string> args = new List<string>(splitCommandline(argument));

			// An empty line gives no words, so zero means nothing was started.
			if (0 == args.Count) {
				return 0;
			}

			string[] commandArgs = new string[args.Count - 1];
			args.CopyTo(1, commandArgs, 0, args.Count - 1);
			string shortName = Path.GetFileNameWithoutExtension(args[0]);
			FileInfo f = new FileInfo(args[0]);
			if (!f.Exists) {
				return 0;
			}
			string assemblyFile = f.FullName;
			AppDomainSetup setup = new AppDomainSetup();
			setup.ApplicationBase = f.DirectoryName;
			setup.ApplicationName = shortName;
			// The current domain's evidence is captured here and passed to ExecuteAssembly inside
			// the new thread.
			Evidence ev = AppDomain.CurrentDomain.Evidence;
			AppDomain ad = createDomainWithHostSession(setup);
			Thread t = new Thread(
				delegate()
				{
					try {
						int rc = ad.ExecuteAssembly(assemblyFile, ev, commandArgs);
						if (0 != rc) {
							MessageBox.Show(
								String.Format("{0} ended with result {1}", shortName, rc), shortName);
						}
					}
					catch (ThreadAbortException) {
						// Do nothing (thus clearing the unhandled thread exception filters).
					}
					catch (Exception x) {
						// Spawning this from a good MicroGDS memory allocation/exception-handling context
						// is semi-dangerous if it ever backfires; otherwise, though, it's fine.
						// (The Thread should always be abortable by now, regardless of this.)
						MessageBox.Show(x.ToString(), shortName);
					}
					finally {
						// The id is read before Unload because the domain cannot be queried
						// afterwards.
						int applicationId = ad.Id;
						// Don't bother with a finally; worst case application can just be removed from the collection elsewhere.
						AppDomain.Unload(ad);
						// TryEnter keeps this thread from blocking while ExitInstance holds the
						// lock and waits on it; if the lock is busy, the entry is left for
						// ExitInstance to remove.
						if (Monitor.TryEnter(startedApplications)) {
							startedApplications.Remove(applicationId);
							Monitor.Exit(startedApplications);
						}
					}
				});
			// Recorded before Start so that ExitInstance can always find and abort this thread.
			recordApplication(ad, t);
			t.Name = "Main " + shortName;
			// The thread is made STA because the hosted program may show Windows Forms UI; this
			// must be set before Start.
			t.SetApartmentState(ApartmentState.STA);
			t.Start();
			return ad.Id;
		}

		/// <summary>
		/// A null startThread marks a domain created for plug-ins or commands rather than for a
		/// running program.
		/// </summary>
		private struct HostedThingy {
			public AppDomain domain;
			public Thread startThread;
		}

		private static AppDomain recordApplication(AppDomain d, Thread t) {
			// The dictionary is created lazily, so every reader must handle null until the first
			// domain is recorded.
			if (null == startedApplications) {
				startedApplications = new Dictionary<int, HostedThingy>(4);
			}
			HostedThingy startedApp = new HostedThingy();
			startedApp.domain = d;
			startedApp.startThread = t;
			Monitor.Enter(startedApplications);
			startedApplications.Add(d.Id, startedApp);
			Monitor.Exit(startedApplications);
			return d;
		}

		/// <summary>
		/// Terminate all threads (loosely) that were started by this host process.
		/// </summary>
		/// <param name="argument">Not used.</param>
		/// <returns>Number of known threads that were abandoned.</returns>
		private static int ExitInstance(string argument)
		{
			// All waits share one five-second budget measured from this point, not five seconds
			// per thread.
			int timeStarted = Environment.TickCount;

			int abandoned = 0;
			if (null != startedApplications) {
				Monitor.Enter(startedApplications);

				// First, request abort for all hosted threads. (Don't block, since user has little control here.)
				foreach (HostedThingy app in startedApplications.Values) {
					if (null != app.startThread) {
						app.startThread.Abort();
					}
				}

				// Second, wait for hosted threads to finish the abort.
				// (Wait at most five seconds since the command was first issued.)
				foreach (HostedThingy app in startedApplications.Values) {
					if (null != app.startThread) {
						// TickCount subtraction stays correct across wraparound because of int
						// overflow; for example, after 1200 ms the next Join waits at most 3800
						// ms.
						int timeElapsed = Environment.TickCount - timeStarted;
						if (5000 <= timeElapsed) {
							break;
						}
						app.startThread.Join(5000 - timeElapsed);
					}
				}

				// Third, have a go at unloading all started AppDomains.
				foreach (KeyValuePair<int, HostedThingy> app in new List<KeyValuePair<int, HostedThingy>>(startedApplications)) {
					try {
						// The key is the domain's id: an unloaded domain cannot be queried for it.
						AppDomain.Unload(app.Value.domain);
						// An entry is removed only after its domain unloads, so abandoned domains
						// stay recorded.
						startedApplications.Remove(app.Key);
					}
					catch (CannotUnloadAppDomainException) {
						// Thrown by any thread not aborted which is busy running unmanaged code.
						// Thrown by a child AppDomain thread not terminated before its parent AppDomain Unload is attempted.
						// (Can't think of any feasible way to prevent these, so just count them and try to get everything we can.)
						abandoned++;
					}
					catch (AppDomainUnloadedException) {
						// Being thrown instead of CannotUnloadAppDomainException in some (not obviously repeatable) circumstances.
						// Thrown for a program's domain its own thread unloaded, leaving its entry here.
						startedApplications.Remove(app.Key);
					}
				}

				Monitor.Exit(startedApplications);
			}
			// Collecting and waiting for finalizers releases remoting proxies to the unloaded
			// domains before the host exits.
			GC.Collect();
			GC.WaitForPendingFinalizers();
			return abandoned;
		}

		private static int LoadCommand(string argument)
		{
			try {
				string[] split = splitAppBaseAndAssemblyQualifiedTypeName(argument);
				// Commands that share a base directory share one plug-in domain.
				AppDomain child = domainForDirectory(split[0]);
				Type t = typeof(Dravarel.MgdsImp.HostCommand);
				Dravarel.MgdsImp.HostCommand hc =
					(Dravarel.MgdsImp.HostCommand)child.CreateInstanceAndUnwrap(
						t.Assembly.FullName, t.FullName);
				// HostCommand is created inside the child domain, so the factory is built there
				// and only the int result crosses back.
				return hc.CreateMicroGDSCommandFactory(split[1]);
			}
			catch (Exception x) {
				// This method only throws for very bad reasons.
				// Just save the data and move on, avoiding saving ad hoc translation here.
				try {
					// On failure the result is whatever SaveExceptionString returns, so callers
					// cannot tell it from a factory id by its sign alone.
					return Dravarel.MgdsImp.HostCommand.SaveExceptionString(x.ToString());
				}
				catch (Exception x2) {
					MessageBox.Show(x2.ToString() + Environment.NewLine + x.ToString(),
						"MicroGDS SaveExceptionString");
					return 0;
				}
			}
		}

		private static int PurgeClosedDocuments(string argument)
		{
			// Each host maintains its own filename:MgdsDocument mapping,
			// so we have to tell it when to lose track of them.
			if (null != startedApplications) {
				foreach (HostedThingy host in startedApplications.Values) {
					// Only plug-in domains keep a document mapping; domains running a program are
					// skipped.
					if (null == host.startThread) {
						Type t = typeof(Dravarel.MgdsImp.HostCommand);
						Dravarel.MgdsImp.HostCommand hc =
							(Dravarel.MgdsImp.HostCommand)host.domain.CreateInstanceAndUnwrap(
								t.Assembly.FullName, t.FullName);
						hc.PurgeClosedDocuments();
					}
				}
			}
			return 0;
		}

		private static AppDomain createDomainWithHostSession(AppDomainSetup info)
		{
			// Every AppDomain we start will want to be able to communicate with its MicroGDS application
			// process, on a document-by-document basis, and it will have to be done from inside
			// the AppDomain. Accordingly, we do that here.
			AppDomain r = AppDomain.CreateDomain(info.ApplicationName, null, info);
			// Session.SetHost runs inside the new domain before anything else uses it, so each
			// domain holds its own session.
			r.DoCallBack(Dravarel.MgdsImp.Session.SetHost);
			return r;
		}

		/// <summary>
		/// Create an <see cref="AppDomain"/> for use by a RealDWG plugin. This is not done automatically
		/// by <see cref="StartApplication(string)"/>, because arguments there are used in the
		/// <see cref="AppDomain"/> constructor.
		/// </summary>
		/// <param name="argument">application base directory path</param>
		/// <returns>identifier for recorded AppDomain</returns>
		private static int CreatePluginAppDomain(string argument)
		{
			DirectoryInfo d = new DirectoryInfo(argument);
			AppDomainSetup setup = new AppDomainSetup();
			setup.ApplicationBase = d.FullName;
			setup.ApplicationName = d.Name;
			// A null thread records this as a plug-in domain, which domainForDirectory can reuse
			// and PurgeClosedDocuments visits.
			return recordApplication(createDomainWithHostSession(setup), null).Id;
		}

		/// <summary>
		/// Break up an argument to <see cref="LoadCommand(string)"/> into its base directory and
		/// assembly-qualified type names.
		/// </summary>
		/// <param name="argument">the command argument</param>
		/// <returns>the base directory and the type name, or null if there is no separator</returns>
		private static string[] splitAppBaseAndAssemblyQualifiedTypeName(string argument) {
			// This follows the same quoting rules as splitCommandline, but only the first unquoted
			// space splits the input; a path with spaces must be quoted.
			StringBuilder sb = new StringBuilder(argument.Length);
			for (int i = 0; i < argument.Length; i++) {
				char c = argument[i];
				switch (c) {
					case ' ':
						// Save the path and assume the rest is the type name.
						return new string[] {sb.ToString(), argument.Substring(i + 1)};
					case '"':
						for (++i; i < argument.Length; i++) {
							c = argument[i];
							if ('"' == c) {
								if (i + 1 < argument.Length && '"' == argument[i + 1]) {
									sb.Append(c);
									i++;
								} else {
									break;
								}
							} else {
								sb.Append(c);
							}
						}
						break;
					default:
						sb.Append(c);
						break;
				}
			}
			// Callers index the result directly, so input without an unquoted space leads to an
			// exception, which LoadCommand catches.
			return null;
		}

		private static AppDomain domainForDirectory(string applicationBase)
		{
			DirectoryInfo d = new DirectoryInfo(applicationBase);
			string b = d.FullName;
			// A snapshot of the field is locked, because recordApplication may create the
			// dictionary during this call; in that case the call runs unlocked.
			object ml = startedApplications;
			if (null != ml) {
				Monitor.Enter(ml);
			}
			try {
				if (null != startedApplications) {
					foreach (HostedThingy v in startedApplications.Values) {
						// Base directories are matched by exact string, so a path differing only
						// in case or a trailing separator gives a second domain.
						if (null == v.startThread && b == v.domain.BaseDirectory) {
							return v.domain;
						}
					}
				}
				AppDomainSetup setup = new AppDomainSetup();
				setup.ApplicationBase = b;
				setup.ApplicationName = d.Name;
				return recordApplication(createDomainWithHostSession(setup), null);
			}
			finally {
				if (null != ml) {
					Monitor.Exit(ml);
				}
			}
		}

		#endregion
	}
}
