/*
 * Registers or unregisters an assembly for COM interop, driven by command-line style options.
 * OBDELIXRegistrator reads either a two-item argument array (Run) or a semicolon-separated string
 * (RegisterAssembly), resolves the target file, checks that it exists, and passes it to an
 * AddinDomainAdapter built from the privileges text. The adapter appends to a log file if one
 * already exists, loads the assembly, and hooks assembly resolution for the duration of the call.
 * It then calls the shared registration helpers, and repeats once against the 64-bit hive when
 * WOW64 support is detected. Run reports failure by throwing, while RegisterAssembly returns the
 * error as text.
 */
using System;
using System.ComponentModel;
using ObroVik.RTD;
using ObroVik.Projects.Common;

namespace ObroVik.Deployment
{
	/// <summary>
	/// ObroVik registrator for COM interop applications.
	/// </summary>
	/// <remarks>
	/// This component provides you with the opportunity to register the ObroVik add-ins
	/// </remarks>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class OBDELIXRegistrator : System.ComponentModel.Component
	{
		/// <summary>
		/// Holds the mode chosen by Run; the finally block copies it back to the caller's ref
		/// argument, so the caller sees it even when registration throws.
		/// </summary>
		private ObroVik.Deployment.OBDELIXRegistrationMode mode;

		public OBDELIXRegistrator()
		{
		}

		/// <summary>
		/// Registers or unregisters a desktop COM add-in.
		/// </summary>
		/// <param name="args">Use <i>/install=</i><i>path</i> and <i>/privileges=administrator|user</i> to register a desktop COM add-in.<br><i>/uninstall=</i><i>path</i> and <i>/privileges=administrator|user</i> to unregister a desktop COM add-in.</param>
		/// <param name="m">Registration mode.</param>
		public void Run(string[] args, ref OBDELIXRegistrationMode m)
		{
			// Starting from the caller's value means m comes back unchanged when args does not
			// hold exactly two items.
			mode = m;
			try
			{
				// Any other argument count does nothing and raises no error.
				if (args.Length == 2)
				{
					string cm = args[0].ToLower();
                    // A first argument without "/uninstall=" at index 0 counts as install, even if
                    // it lacks "/install=".
                    if (Projects.Common.Utilities.IndexOfOBDELIXString(cm, "/uninstall=") == 0)
					{
						mode = OBDELIXRegistrationMode.Uninstall;
					}
					else
					{
						mode = OBDELIXRegistrationMode.Install;
					}
					// Both prefixes are stripped wherever they occur, and GetFullPath resolves a
					// relative path against the current directory, not against the caller's
					// directory.
					cm = cm.Replace("/install=", string.Empty);
					cm = cm.Replace("/uninstall=", string.Empty);
					cm = System.IO.Path.GetFullPath(cm);
					// The adapter switches to user mode only when the helper matches this text to
					// "user"; anything else, including a value with no prefix, means
					// administrator.
					string privileges = args[1].ToLower();
					privileges = privileges.Replace("/privileges=", string.Empty);
					if (!System.IO.File.Exists(cm))
					{
						throw new System.ApplicationException("The '" + cm + "' file doesn't exist in the application directory.");
					}
					if (mode == OBDELIXRegistrationMode.Install)
					{
						AddinDomainAdapter s = new AddinDomainAdapter(privileges);
						// An empty log path here means no log file is opened.
						s.RegisterForComInterop(true, "assembly", cm, true, string.Empty);
					}
					else
					{
						AddinDomainAdapter s = new AddinDomainAdapter(privileges);
						s.RegisterForComInterop(false, "assembly", cm, false, string.Empty);
					}
				}
			}
			finally
			{
				m = mode;
			}
		}

		/// <summary>
		/// Registers or unregisters a desktop COM add-in. The result is the null value if no exception is thrown. Otherwise, the result is the exception as a string.
		/// </summary>
		/// <param name="commandLine">Use <i>/install=</i><i>path</i> and <i>/privileges=administrator|user</i> to register a desktop COM add-in.<br><i>/uninstall=</i><i>path</i> and <i>/privileges=administrator|user</i> to unregister a desktop COM add-in.</param>
		public string RegisterAssembly(string commandLine)
		{
			string logpath = string.Empty;
			string privileges = @"administrator";
			string configName = string.Empty;
			string path = string.Empty;
			string directoryPath = string.Empty;
			OBDELIXRegistrationMode mode = OBDELIXRegistrationMode.Install;
			try
			{
				mode = OBDELIXRegistrationMode.Install;
				// The first item is taken as a file path whose directory anchors relative paths.
				// For example, "c:\app\setup.exe;/install=addin.dll" gives directoryPath "c:\app"
				// and path "c:\app\addin.dll". All text is lowercased first.
				string[] args = commandLine.ToLowerInvariant().Split(';');
				// At least one option after the base path is required.
				if (args.Length <= 1)
				{
					throw new System.ArgumentException("Wrong command line.");
				}
				directoryPath = System.IO.Path.GetDirectoryName(args[0]);
				// Options may come in any order, later duplicates overwrite earlier ones, and
				// unrecognized items are ignored.
				for (int i = 1; i < args.Length; i++)
				{
					string a = args[i].Trim();
					if (Projects.Common.Utilities.IndexOfOBDELIXString(a, "/install=") == 0)
					{
						path = a.Replace("/install=", string.Empty);
						if (!System.IO.Path.IsPathRooted(path))
						{
							path = System.IO.Path.Combine(directoryPath, path);
						}
						path = System.IO.Path.GetFullPath(path);
					}
					else if (Projects.Common.Utilities.IndexOfOBDELIXString(a, "/uninstall=") == 0)
					{
						// A later "/install=" item replaces the path but never resets the mode to
						// Install.
						mode = OBDELIXRegistrationMode.Uninstall;
						path = a.Replace("/uninstall=", string.Empty);
						if (!System.IO.Path.IsPathRooted(path))
						{
							path = System.IO.Path.Combine(directoryPath, path);
						}
						path = System.IO.Path.GetFullPath(path);
					}
					else if (Projects.Common.Utilities.IndexOfOBDELIXString(a, "/privileges=") == 0)
					{
						privileges = a.Replace("/privileges=", string.Empty);
					}
					else if (Projects.Common.Utilities.IndexOfOBDELIXString(a, "/log=") == 0)
					{
						logpath = a.Replace("/log=", string.Empty);
						if (!System.IO.Path.IsPathRooted(logpath))
						{
							logpath = System.IO.Path.Combine(directoryPath, logpath);
						}
						logpath = System.IO.Path.GetFullPath(logpath);
					}
					else if (Projects.Common.Utilities.IndexOfOBDELIXString(a, "/configName=") == 0)
					{
						configName = a.Replace("/configName=", string.Empty);
					}
				}
				// The adapter writes to this default log only if the file already exists.
				if (string.IsNullOrEmpty(logpath))
				{
					logpath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), @"ObroVik\adxregistrator.log");
				}
				// With neither "/install=" nor "/uninstall=", path stays empty and fails this
				// check.
				if (!System.IO.File.Exists(path))
				{
					throw new System.ApplicationException("The '" + path + "' file doesn't exist in the application directory.");
				}
				if (mode == OBDELIXRegistrationMode.Install)
				{
					AddinDomainAdapter s = new AddinDomainAdapter(privileges);
					s.RegisterForComInterop(true, "assembly", path, false, logpath);
				}
				else
				{
					AddinDomainAdapter s = new AddinDomainAdapter(privileges);
					s.RegisterForComInterop(false, "assembly", path, false, logpath);
				}
			}
			catch (System.Exception ex)
			{
				// Every failure, including a bad command line, comes back as newline-prefixed
				// text; a null result means success.
				string msg = System.Environment.NewLine + ObroVik.RTD.OBDELIXExceptionManager.ExceptionToString(ex);
				return msg;
			}
			return null;
		}
	}

	/// <exclude/>
	internal class AddinDomainAdapter : System.MarshalByRefObject
	{
		/// <summary>
		/// Opened at the start of each RegisterForComInterop call and closed in its finally block.
		/// </summary>
		private System.IO.FileStream logFile;
		private bool admin;

		public AddinDomainAdapter(string privileges)
		{
			admin = true;
			if (Projects.Common.Utilities.CompareOBDELIXStrings(privileges, "user"))
			{
				admin = false;
			}
		}

		private void WriteToLog(string text)
		{
			// The lock serializes writes to the shared stream, and the empty catch keeps a logging
			// failure from stopping registration.
			lock (this)
			{
				try
				{
					if (logFile != null)
					{
						// Width-2 fields are padded with spaces, which are then turned into zeros,
						// so 9:05:03 becomes "09:05:03"; the stream handle follows as at least
						// four digits.
						string m = string.Format("{0,2:d}:{1,2:d}:{2,2:d}", 
							System.DateTime.Now.Hour, 
							System.DateTime.Now.Minute, 
							System.DateTime.Now.Second);
						m = m.Replace(' ', '0');
						m = m + " " + logFile.SafeFileHandle.DangerousGetHandle().ToInt64().ToString("d4") + " ";
						byte[] buf = System.Text.Encoding.UTF8.GetBytes(m + text + System.Environment.NewLine);
						logFile.Write(buf, 0, buf.Length);
					}
				}
				catch
				{
				}
			}
		}

		#region Desktop support

		/// <summary>
		/// Returns true whenever it completes; failures surface as exceptions after the finally
		/// block has cleaned up.
		/// </summary>
		public bool RegisterForComInterop(bool register, string dllType, string dllPath, bool showExceptions, string logFullPath)
		{
			Projects.Common.OBDELIXTargetRegistryHive target = Projects.Common.OBDELIXTargetRegistryHive.trh32Bits;
			System.Reflection.Assembly asmIn = null;
			System.AppDomain appDomain = null;
			try
			{
				// An empty or missing log path leaves logFile null, so WriteToLog writes nothing.
				if (System.IO.File.Exists(logFullPath))
				{
					logFile = new System.IO.FileStream(logFullPath,
						System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite);
					logFile.Seek(0, System.IO.SeekOrigin.End);
				}
				if (Projects.Common.Utilities.CompareOBDELIXStrings(dllType, "assembly"))
				{
					bool dual = false;
					bool iswow64 = true;
					WriteToLog("Connecting to the application domain of the ObroVik loader.");
					appDomain = System.AppDomain.CurrentDomain;
					// While attached, the handler answers every failed resolution in the current
					// domain with this library's assembly.
					appDomain.AssemblyResolve += new System.ResolveEventHandler(AssemblyResolveEventHandler);
					WriteToLog("Success.");
					WriteToLog("Loading the '" + System.IO.Path.GetFileName(dllPath) + "' assembly.");
					asmIn = System.Reflection.Assembly.LoadFile(dllPath);
					WriteToLog("Success.");
					// The first pass uses the 32-bit hive and logs its progress. If
					// CheckSystemWow64Support returns true, dual is set and a second, unlogged
					// pass targets the 64-bit hive; that pass clears dual and ends the loop, so
					// there are at most two passes.
					do 
					{
						if (register)
						{
							if (!dual)
							{
								if (admin)
								{
									WriteToLog("Registering the '" + System.IO.Path.GetFileName(dllPath) + "' assembly (administrator).");
								}
								else
								{
									WriteToLog("Registering the '" + System.IO.Path.GetFileName(dllPath) + "' assembly (user).");
								}
							}
							Projects.Common.Utilities.Instance.RegisterAssembly(asmIn, true, admin, target, true);
							if (!dual)
							{
								WriteToLog("The ' " + System.IO.Path.GetFileName(dllPath) + "' assembly has been registered successfully.");
							}
						}
						else 
						{
							if (!dual)
							{
								if (admin)
								{
									WriteToLog("Unregistering the '" + System.IO.Path.GetFileName(dllPath) + "' assembly (administrator).");
								}
								else
								{
									WriteToLog("Unregistering the '" + System.IO.Path.GetFileName(dllPath) + "' assembly (user).");
								}
							}
							Projects.Common.Utilities.Instance.UnregisterAssembly(asmIn, admin, target, true, true);
							if (!dual)
							{
								WriteToLog("The ' " + System.IO.Path.GetFileName(dllPath) + "' assembly has been unregistered successfully.");
							}
						}

						if (!dual)
						{
							if (Projects.Common.Utilities.CheckSystemWow64Support(ref iswow64))
							{
								dual = true;
								target = Projects.Common.OBDELIXTargetRegistryHive.trh64Bits;
							}
						}
						else
						{
							dual = false;
						}
					} 
					while (dual);
				}
			}
			finally
			{
				// Detaching here keeps the handler from outliving the call, even when loading or
				// registration throws.
				if (appDomain != null)
				{
					appDomain.AssemblyResolve -= new System.ResolveEventHandler(AssemblyResolveEventHandler);
				}
				if (logFile != null)
				{
					logFile.Close();
				}
			}
			return true;
		}

		/// <summary>
		/// Ignores the requested name and always returns the assembly containing
		/// OBDELIXRegistrator.
		/// </summary>
		public static System.Reflection.Assembly AssemblyResolveEventHandler(Object sender, ResolveEventArgs args)
		{
			return typeof(OBDELIXRegistrator).Assembly;
		}

		#endregion
	}
}
