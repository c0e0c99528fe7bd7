/*
 * Registers or unregisters a managed assembly through Utilities.Instance for two kinds of caller.
 * The RegistrationService chain returns an integer code and can append to a log. The ClickOnce
 * methods return a bool and report failures by dialog or by a wrapped exception. Every path hooks
 * AssemblyResolve before loading the target, runs the register or unregister call for the 32-bit
 * hive, repeats it for the 64-bit hive when CheckSystemWow64Support returns true, and unhooks in
 * finally. The shorter overloads only fill defaults and forward.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Reflection;
using System.ComponentModel;
using System.Text;
using ObroVik.Projects.Common;

namespace ObroVik.RTD {
    [ToolboxItem(false)]
    public class OBDELIXLoaderSupport : System.ComponentModel.Component
    {
        /// <summary>
        /// Results use HRESULT numbering: 0 is success. result starts at 2, so any exception caught
        /// in RegistrationService_3 is reported as 2.
        /// </summary>
        private const int S_OK = 0;
        private const int ERROR_FILE_NOT_FOUND = 2;
        /// <summary>
        /// This name is joined onto the folder chosen in RegistrationService_3: a folder F gives
        /// F\adxloader.log.
        /// </summary>
        private string logFileName = "adxloader.log";
        /// <summary>
        /// It stays null unless the chosen log file already exists, and WriteToLog writes nothing
        /// while it is null. The finally block of RegistrationService_3 closes it.
        /// </summary>
        private FileStream logFile;
        /// <summary>
        /// Every constructor call overwrites this, so it refers to the most recently created
        /// instance.
        /// </summary>
        private static OBDELIXLoaderSupport loaderSupportInst;
		public OBDELIXLoaderSupport() {
            loaderSupportInst = this;
        }
        /// <summary>
        /// Each line reads "hh:mm:ss handle thread text". At 9:05:07 the {0,2:d} format yields " 9:
        /// 5: 7", and Replace turns the padding into zeros: "09:05:07". Handle and thread id print
        /// at least four digits. The lock serializes writers on this instance, and the empty catch
        /// drops formatting or I/O errors so logging cannot stop a registration.
        /// </summary>
        private void WriteToLog(string text) {
            lock (this) {
                try {
                    if (logFile != null) {
                        string timeString = string.Format("{0,2:d}:{1,2:d}:{2,2:d}", DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
                        timeString = timeString.Replace(' ', '0');
                        string time = timeString + " " + logFile.SafeFileHandle.DangerousGetHandle().ToInt64().ToString("d4") + " " + AppDomain.GetCurrentThreadId().ToString("d4") + " ";
                        byte[] bytes = Encoding.UTF8.GetBytes(time + text + Environment.NewLine);
                        logFile.Write(bytes, 0, bytes.Length);
                    }
                } catch { }
            }
        }
        /// <summary>
        /// Forwards with adminRegistration set to true.
        /// </summary>
        public int RegistrationService(bool register, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string assemblyIdentity, bool generateLogFile) {
            return RegistrationService_2(register, assemblyIdentity, generateLogFile, true);
        }
        /// <summary>
        /// Forwards with logFilePath null, which selects the default log location.
        /// </summary>
        public int RegistrationService_2(bool register, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string assemblyIdentity, 
                bool generateLogFile, bool adminRegistration) {
            return RegistrationService_3(register, assemblyIdentity, generateLogFile, adminRegistration, null);
        }
        /// <summary>
        /// Returns 0 on success or 2 on failure. The catch logs the message plus one level of inner
        /// message and does not rethrow. The MarshalAs attributes receive each string as a
        /// null-terminated UTF-16 pointer from unmanaged callers.
        /// </summary>
        public int RegistrationService_3(bool register, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string assemblyIdentity, 
                bool generateLogFile, bool adminRegistration,
                [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string logFilePath) {
            Assembly asm = null;
            AppDomain currentDomain = null;
            int result = ERROR_FILE_NOT_FOUND;
            try {
                string defaultLogFilePath;
                if (generateLogFile) {
                    if (!string.IsNullOrEmpty(logFilePath)) {
                        if (System.IO.File.Exists(logFilePath)) {
                            // An explicit path is opened, never created. Seeking to End makes new
                            // lines append after existing content, and FileShare.ReadWrite lets
                            // other handles keep reading and writing the file.
                            this.logFile = new System.IO.FileStream(logFilePath, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, FileShare.ReadWrite);
                            this.logFile.Seek(0, System.IO.SeekOrigin.End);
                        }
                    } else {
                        // If no path is given, a folder is looked up from the loader manifest
                        // beside the base directory, falling back to a ObroVik folder under My
                        // Documents.
                        defaultLogFilePath = Utilities.GetLoaderLogPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "adxloader.dll.manifest"));
                        // An empty lookup result falls back to Personal\ObroVik\adxloader.log.
                        // Otherwise the file name is appended to the returned folder.
                        if (string.IsNullOrEmpty(defaultLogFilePath)) {
                            defaultLogFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), @"ObroVik\" + this.logFileName);
                        } else {
                            defaultLogFilePath = Path.Combine(defaultLogFilePath, this.logFileName);
                        }
                        // A missing default file likewise leaves logFile null, and the run
                        // proceeds without logging.
                        if (System.IO.File.Exists(defaultLogFilePath)) {
                            this.logFile = new System.IO.FileStream(defaultLogFilePath, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, FileShare.ReadWrite);
                            this.logFile.Seek(0, System.IO.SeekOrigin.End);
                        }
                    }
                }
                WriteToLog("Connecting to the application domain of the ObroVik loader.");
                currentDomain = AppDomain.CurrentDomain;
                // The handler is hooked before Load, so any assembly the runtime cannot find
                // during loading or registration reaches AssemblyResolveEventHandler. The finally
                // block removes it on both outcomes.
                currentDomain.AssemblyResolve += new ResolveEventHandler(AssemblyResolveEventHandler);
                WriteToLog("Success.");
                WriteToLog("Loading the '" + assemblyIdentity + "' assembly.");
                // The handler is already hooked, so a failed lookup for this identity itself also
                // reaches AssemblyResolveEventHandler.
                asm = currentDomain.Load(assemblyIdentity);
                WriteToLog("Success.");

                // test Bit/Wow64 Support
                bool dual = false;
                // isWow64 is passed by ref, but only the bool that CheckSystemWow64Support returns
                // decides whether a second pass runs.
                bool isWow64 = true;
                OBDELIXTargetRegistryHive target = OBDELIXTargetRegistryHive.trh32Bits;
                // Trace: the first pass has dual false, targets trh32Bits and writes log lines. If
                // the check returns true, dual becomes true and the target becomes trh64Bits, so
                // the loop repeats silently. That second pass resets dual to false and the loop
                // ends. A false check means a single 32-bit pass.
                do {
                    if (register) {
                        if (!dual)
                            if (adminRegistration)
                                WriteToLog("Registering the '" + assemblyIdentity + "' assembly (administrator).");
                            else
                                WriteToLog("Registering the '" + assemblyIdentity + "' assembly (user).");
                        // Passes the caller's adminRegistration and the current hive, whereas the
                        // ClickOnce methods pass false in this position.
                        Utilities.Instance.RegisterAssembly(asm, true, adminRegistration, target, true);
                        if (!dual)
                            WriteToLog("The ' " + assemblyIdentity + "' assembly has been registered successfully.");
                    } else	{
                        if (!dual)
                            if (adminRegistration)
                                WriteToLog("Unregistering the '" + assemblyIdentity + "' assembly (administrator).");
                            else
                                WriteToLog("Unregistering the '" + assemblyIdentity + "' assembly (user).");
                        Utilities.Instance.UnregisterAssembly(asm, adminRegistration, target, true, true);
                        if (!dual)
                            WriteToLog("The ' " + assemblyIdentity + "' assembly has been unregistered successfully.");
                    }
                    if (!dual) {
                        if (Utilities.CheckSystemWow64Support(ref isWow64)) {
                            dual = true;
                            target = OBDELIXTargetRegistryHive.trh64Bits;
                        }
                    }
                    else
                        dual = false;
                } while (dual);
                // This is set only after both passes finish, so a failure in the 64-bit pass still
                // yields 2 although the 32-bit pass already ran.
                result = S_OK;

            } catch (Exception err) {
                WriteToLog("Error: " + err.Message);
                if (err.InnerException != null)
                    WriteToLog("       Inner Exception: " + err.InnerException.Message);
            } finally {
                // Runs on both outcomes, so each logged run ends with its code, for example
                // "HRESULT = 0." or "HRESULT = 2.".
                if (register)
                    WriteToLog("The managed registration process is complete with HRESULT = " + result.ToString() + ".");
                else
                    WriteToLog("The managed unregistration process is complete with HRESULT = " + result.ToString() + ".");
                // A new delegate over the same static method compares equal to the one added, so
                // -= removes it.
                if (currentDomain != null)
                    currentDomain.AssemblyResolve -= new ResolveEventHandler(AssemblyResolveEventHandler);
                if (logFile != null)
                    logFile.Close();
            }
            return result;
        }
        public bool ClickOnceRegistrationService(bool register, string assemblyIdentity, bool showExceptions, EventHandler closeProgress) {
            return ClickOnceRegistrationService_2(register, assemblyIdentity, showExceptions, closeProgress, 0);
        }
        /// <summary>
        /// A flags value of 0 or below skips the module step. The hive passes match
        /// RegistrationService_3 but have no logging and pass false in the admin position.
        /// </summary>
        public bool ClickOnceRegistrationService_2(bool register, string assemblyIdentity, bool showExceptions, EventHandler closeProgress, int flags) {
            Assembly asm = null;
            AppDomain currentDomain = null;
            try {
                currentDomain = AppDomain.CurrentDomain;
                currentDomain.AssemblyResolve += new ResolveEventHandler(AssemblyResolveEventHandler);
                asm = currentDomain.Load(assemblyIdentity);
                // test Bit/Wow64 Support
                bool dual = false;
                bool isWow64 = true;
                OBDELIXTargetRegistryHive target = OBDELIXTargetRegistryHive.trh32Bits;
                do {
                    if (register) {
                        Utilities.Instance.RegisterAssembly(asm, true, false, target, true);
                    } else {
                        Utilities.Instance.UnregisterAssembly(asm, false, target, true, true);
                    }
                    if (!dual) {
                        if (Utilities.CheckSystemWow64Support(ref isWow64)) {
                            dual = true;
                            target = OBDELIXTargetRegistryHive.trh64Bits;
                        }
                    } else
                        dual = false;
                } while (dual);

                // For any positive flags, each class whose direct base type name contains
                // "OBDELIXClickOnceModule" is created and its base's non-public DoClickOnceAction is
                // called with the flags.
                if (flags > 0) {
                    Type asmType;
                    Type[] asmTypes;
                    string baseName;
                    object module = null;
                    object[] parameters = { flags };
                    asmTypes = asm.GetTypes();
                    for (int i = 0; i < asmTypes.Length; i++) {
                        asmType = asmTypes[i];
                        if (asmType.IsClass) {
							if (asmType.BaseType != null) {
								baseName = asmType.BaseType.Name;
								// Only the direct base type's short Name is tested, by substring.
								// A class deriving from a subclass of the module type is not
								// matched, and the namespace plays no part.
								if (Utilities.IndexOfOBDELIXString(baseName, "OBDELIXClickOnceModule") >= 0) {
									// The binding flags include NonPublic and Instance but not
									// Public, so a public DoClickOnceAction is not found and the
									// class is skipped. IgnoreCase accepts any letter case.
									MethodInfo mi = asmTypes[i].BaseType.GetMethod("DoClickOnceAction", BindingFlags.IgnoreCase |
                                        BindingFlags.Instance | BindingFlags.InvokeMethod | BindingFlags.NonPublic);
									if (mi != null) {
										try {
											// Activator.CreateInstance needs a public
											// parameterless constructor. If it throws, the
											// exception leaves the loop and the outer catch ends
											// the whole call with a failure.
											module = Activator.CreateInstance(asmTypes[i]);
											if (module != null) {
												// The parameters array holds flags boxed as its
												// single element, so the target method must take one
												// int argument.
												mi.Invoke(module, parameters);
											}
										}  finally {
											if (module != null) {
												// Dispose is invoked by name from the finally block,
												// so it runs even when DoClickOnceAction throws.
												module.GetType().InvokeMember("Dispose", BindingFlags.InvokeMethod, null, module, null);
											}
										}
									}
								}
							}
                        }
                    }
                }
            } catch (Exception err) {
                // closeProgress fires first, so any progress display closes before the dialog or
                // the throw. With showExceptions true the dialog shows and false is returned.
                // Otherwise an ApplicationException carrying the same message is thrown, and the
                // return false is not reached.
                if (closeProgress != null)
                    closeProgress(this, EventArgs.Empty);
                if (showExceptions)
                    DoError(this, err);
                else
                    throw new ApplicationException(err.Message, err);
                return false;
            } finally {
                if (currentDomain != null)
                    currentDomain.AssemblyResolve -= new ResolveEventHandler(AssemblyResolveEventHandler);
            }
            return true;
        }
        /// <summary>
        /// Only dllType "assembly" (compared by CompareOBDELIXStrings) loads and registers anything.
        /// Other values return true without registering.
        /// </summary>
        public bool ClickOnceRegisterForComInterop(bool register, string dllType, string dllPath, 
            bool showExceptions, EventHandler closeProgress) {
            Assembly asm = null;
            AppDomain currentDomain = null;
            try {
                if (Utilities.CompareOBDELIXStrings(dllType, "assembly")) {
                    currentDomain = AppDomain.CurrentDomain;
                    currentDomain.AssemblyResolve += new ResolveEventHandler(AssemblyResolveEventHandler);
                    // LoadFrom loads by file path, unlike the identity-based Load in the other
                    // methods. The same one-or-two hive passes follow, with false in the admin
                    // position.
                    asm = Assembly.LoadFrom(dllPath);

                    // test Bit/Wow64 Support
                    bool dual = false;
                    bool isWow64 = true;
                    OBDELIXTargetRegistryHive target = OBDELIXTargetRegistryHive.trh32Bits;
                    do {
                        if (register) {
                            Utilities.Instance.RegisterAssembly(asm, true, false, target, true);
                        } else {
                            Utilities.Instance.UnregisterAssembly(asm, false, target, true, true);
                        }
                        if (!dual) {
                            if (Utilities.CheckSystemWow64Support(ref isWow64)) {
                                dual = true;
                                target = OBDELIXTargetRegistryHive.trh64Bits;
                            }
                        } else
                            dual = false;
                    } while (dual);
                } else if (Utilities.CompareOBDELIXStrings(dllType, "dll")) {
                }
            } catch (Exception err) {
                if (closeProgress != null)
                    closeProgress(this, EventArgs.Empty);
                if (showExceptions)
                    DoError(this, err);
                else
                    throw new ApplicationException(err.Message, err);
                return false;
            } finally {
                if (currentDomain != null)
                    currentDomain.AssemblyResolve -= new ResolveEventHandler(AssemblyResolveEventHandler);
            }
            return true;
        }
        /// <summary>
        /// The caption uses the runtime type of sender, so from this class it reads
        /// "ObroVik.RTD.OBDELIXLoaderSupport error: the setup has fired an exception. ". The dialog
        /// offers OK only, with the Hand icon, and passes e for the Details section.
        /// </summary>
        private void DoError(object sender, Exception e) {
            string text = "The add-in registration fails. See 'Details' section to get more detailed information about the error.";
            string captionFormat = "{0} error: the setup has fired an exception. ";
            OBDELIXExceptionManager.ShowDialog(string.Format(captionFormat, sender.GetType().FullName), text, e,
                                           MessageBoxButtons.OK, MessageBoxIcon.Hand, OBDELIXExceptionManager.UserErrorDefaultButton.Default);
        }
        /// <summary>
        /// Ignores args.Name and returns the assembly containing this class, so a lookup for any
        /// missing assembly receives this one.
        /// </summary>
        public static Assembly AssemblyResolveEventHandler(object sender, ResolveEventArgs args) {
            return typeof(OBDELIXLoaderSupport).Assembly;
        }
    }
}
