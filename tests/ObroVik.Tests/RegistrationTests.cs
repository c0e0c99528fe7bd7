/*
 * Registers SampleAddin per user through each entry point, then reads the HKEY_CURRENT_USER keys
 * back. The entry points are OBDELIXRegistrator.Run, its one-line RegisterAssembly, and the
 * registration-service and ClickOnce methods of OBDELIXLoaderSupport. The constructor gives each
 * test its own temporary folder, holding a copy of this assembly and a log that already has one
 * line. Dispose removes the CLSID, ProgId and marker keys and the folder, so a test that fails
 * part way leaves nothing for the next test's AssertUnregistered to trip on.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using ObroVik.Deployment;
using ObroVik.RTD;
using Xunit;

namespace ObroVik.Tests
{
	/// <summary>
	/// The add-in these tests register: its register functions leave a marker key behind.
	/// </summary>
	[ComVisible(true), Guid("6B0E3C2A-9F14-4D8E-A2B7-5C1F0D9E8A31"), ProgId("ObroVik.Tests.SampleAddin")]
	public class SampleAddin
	{
		/// <summary>
		/// Present only between the register and unregister functions, so its presence shows
		/// whether the assembly's [ComRegisterFunction] and [ComUnregisterFunction] methods were
		/// called.
		/// </summary>
		public const string MarkerKey = @"Software\ObroVik.Tests\Registered";

		[ComRegisterFunction]
		private static void Register(Type type)
		{
			// Close releases the handle that CreateSubKey opens; CreateSubKey also opens the key
			// when it already exists.
			Registry.CurrentUser.CreateSubKey(MarkerKey).Close();
		}

		[ComUnregisterFunction]
		private static void Unregister(Type type)
		{
			// False means a missing key is not an error, so unregistering without a prior
			// registration does not throw.
			Registry.CurrentUser.DeleteSubKeyTree(MarkerKey, false);
		}
	}

	/// <summary>
	/// Registers SampleAddin per user through each entry point and reads the keys back.
	/// </summary>
	public class RegistrationTests : IDisposable
	{
		/// <summary>
		/// The CLSID in the uppercase, braced form that matches the Guid attribute on SampleAddin.
		/// </summary>
		private const string ClsidKey = @"Software\Classes\CLSID\{6B0E3C2A-9F14-4D8E-A2B7-5C1F0D9E8A31}";
		private const string ProgIdKey = @"Software\Classes\ObroVik.Tests.SampleAddin";
		private static readonly string AddinPath = typeof(SampleAddin).Assembly.Location;
		/// <summary>
		/// The assembly's full name, for the entry points that take an identity rather than a path.
		/// </summary>
		private static readonly string Identity = typeof(SampleAddin).Assembly.FullName;
		// OBDELIXRegistrator lowercases its command line, so the add-in is copied to a lowercase path.
		private readonly string folder = Path.Combine(Path.GetTempPath(), "obrovik-tests-" + Guid.NewGuid().ToString("N"));
		private readonly string addinCopy;
		private readonly string log;

		/// <summary>
		/// The folder name carries a fresh Guid, so File.Copy without overwrite cannot meet an
		/// earlier copy. The log's first line lets tests check that later writes append to it
		/// rather than replace it.
		/// </summary>
		public RegistrationTests()
		{
			Directory.CreateDirectory(folder);
			addinCopy = Path.Combine(folder, "addin.dll");
			File.Copy(AddinPath, addinCopy);
			log = Path.Combine(folder, "setup.log");
			File.WriteAllText(log, "first line" + Environment.NewLine);
		}

		public void Dispose()
		{
			Registry.CurrentUser.DeleteSubKeyTree(ClsidKey, false);
			Registry.CurrentUser.DeleteSubKeyTree(ProgIdKey, false);
			Registry.CurrentUser.DeleteSubKeyTree(SampleAddin.MarkerKey, false);
			Directory.Delete(folder, true);
		}

		/// <summary>
		/// CodeBase must be set, so every entry point tested here has to register with a code base.
		/// </summary>
		private static void AssertRegistered()
		{
			using (RegistryKey server = Registry.CurrentUser.OpenSubKey(ClsidKey + @"\InprocServer32"))
			{
				Assert.NotNull(server);
				Assert.Equal("mscoree.dll", server.GetValue(""));
				Assert.Equal(typeof(SampleAddin).FullName, server.GetValue("Class"));
				Assert.Equal(Identity, server.GetValue("Assembly"));
				Assert.NotNull(server.GetValue("RuntimeVersion"));
				Assert.NotNull(server.GetValue("CodeBase"));
			}
			// Each key points at the other: the CLSID's ProgId names the ProgId key, and the
			// ProgId key's CLSID names the class.
			Assert.Equal("ObroVik.Tests.SampleAddin", Registry.CurrentUser.OpenSubKey(ClsidKey + @"\ProgId").GetValue(""));
			Assert.Equal("{6B0E3C2A-9F14-4D8E-A2B7-5C1F0D9E8A31}", Registry.CurrentUser.OpenSubKey(ProgIdKey + @"\CLSID").GetValue(""));
			Assert.NotNull(Registry.CurrentUser.OpenSubKey(SampleAddin.MarkerKey));
		}

		private static void AssertUnregistered()
		{
			// Checks that whole keys are gone, not just their values, and that the unregister
			// function ran.
			Assert.Null(Registry.CurrentUser.OpenSubKey(ClsidKey));
			Assert.Null(Registry.CurrentUser.OpenSubKey(ProgIdKey));
			Assert.Null(Registry.CurrentUser.OpenSubKey(SampleAddin.MarkerKey));
		}

		[Fact]
		public void RunInstallsAndUninstallsAndReturnsTheMode()
		{
			OBDELIXRegistrator registrator = new OBDELIXRegistrator();
			// Starts at Uninstall so that the assert below shows Run set the mode itself.
			OBDELIXRegistrationMode mode = OBDELIXRegistrationMode.Uninstall;
			registrator.Run(new[] { "/install=" + addinCopy, "/privileges=user" }, ref mode);
			Assert.Equal(OBDELIXRegistrationMode.Install, mode);
			AssertRegistered();

			// The privileges value is given in uppercase here, and it is still accepted.
			registrator.Run(new[] { "/uninstall=" + addinCopy, "/privileges=USER" }, ref mode);
			Assert.Equal(OBDELIXRegistrationMode.Uninstall, mode);
			AssertUnregistered();
		}

		[Fact]
		public void RunThrowsForAPathThatDoesNotExist()
		{
			OBDELIXRegistrationMode mode = OBDELIXRegistrationMode.Uninstall;
			Assert.Throws<ApplicationException>(() =>
				new OBDELIXRegistrator().Run(new[] { "/install=" + Path.Combine(folder, "missing.dll"), "/privileges=user" }, ref mode));
			// Run sets the mode before it throws, and it registers nothing.
			Assert.Equal(OBDELIXRegistrationMode.Install, mode);
			AssertUnregistered();
		}

		[Fact]
		public void RegisterAssemblyTakesOneLineAndAppendsToTheLog()
		{
			OBDELIXRegistrator registrator = new OBDELIXRegistrator();
			string setup = Path.Combine(folder, "setup.exe");
			// Setup path first, then switches, separated by semicolons; addin.dll and setup.log
			// are named without a folder and are found beside setup.exe. Null means success.
			Assert.Null(registrator.RegisterAssembly(setup + ";/install=addin.dll;/privileges=user;/log=setup.log"));
			AssertRegistered();
			Assert.Null(registrator.RegisterAssembly(setup + ";/uninstall=addin.dll;/privileges=user;/log=setup.log"));
			AssertUnregistered();

			string[] lines = File.ReadAllLines(log);
			// The log keeps its original first line, so the registrator appended to it.
			Assert.Equal("first line", lines[0]);
			Assert.Contains(lines, l => l.EndsWith("Registering the 'addin.dll' assembly (user)."));
			Assert.Contains(lines, l => l.EndsWith("Unregistering the 'addin.dll' assembly (user)."));
		}

		[Fact]
		public void RegisterAssemblyReturnsTheErrorAsText()
		{
			OBDELIXRegistrator registrator = new OBDELIXRegistrator();
			// RegisterAssembly returns errors as text: a line without switches is a wrong command
			// line, and a missing file or no install switch reports "doesn't exist".
			Assert.Contains("Wrong command line.", registrator.RegisterAssembly(addinCopy));
			Assert.Contains("doesn't exist", registrator.RegisterAssembly(Path.Combine(folder, "setup.exe") + ";/install=missing.dll;/privileges=user"));
			Assert.Contains("doesn't exist", registrator.RegisterAssembly(Path.Combine(folder, "setup.exe") + ";/privileges=user"));
		}

		[Fact]
		public void RegistrationServiceRegistersByIdentityAndLogs()
		{
			OBDELIXLoaderSupport loader = new OBDELIXLoaderSupport();
			// Returns 0 on success; only this call is given the log path, so the last line logged
			// comes from it.
			Assert.Equal(0, loader.RegistrationService_3(true, Identity, true, false, log));
			AssertRegistered();
			Assert.Equal(0, loader.RegistrationService_2(false, Identity, false, false));
			AssertUnregistered();

			string[] lines = File.ReadAllLines(log);
			Assert.Equal("first line", lines[0]);
			Assert.Contains(lines, l => l.EndsWith("Registering the '" + Identity + "' assembly (user)."));
			Assert.EndsWith("The managed registration process is complete with HRESULT = 0.", lines[lines.Length - 1]);
		}

		[Fact]
		public void RegistrationServiceLogsToTheFolderTheLoaderManifestNames()
		{
			// With no log path, the service writes adxloader.log in the logFolder that this
			// manifest names. The finally block deletes the manifest so that other tests do not
			// log there.
			string manifest = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "adxloader.dll.manifest");
			string loaderLog = Path.Combine(folder, "adxloader.log");
			File.WriteAllText(loaderLog, "");
			File.WriteAllText(manifest, "<configuration><loaderSettings logFolder=\"" + folder + "\" /></configuration>");
			try
			{
				// Unregistering when nothing is registered still returns 0.
				Assert.Equal(0, new OBDELIXLoaderSupport().RegistrationService_3(false, Identity, true, false, null));
			}
			finally
			{
				File.Delete(manifest);
			}
			Assert.Contains("The managed unregistration process is complete with HRESULT = 0.", File.ReadAllText(loaderLog));
		}

		[Fact]
		public void RegistrationServiceReturnsTwoWhenItFails()
		{
			// An empty identity fails: it returns 2 and logs an "Error: " line and HRESULT 2.
			Assert.Equal(2, new OBDELIXLoaderSupport().RegistrationService_3(true, "", true, false, log));
			Assert.Contains(File.ReadAllLines(log), l => l.Contains("Error: "));
			Assert.Contains(File.ReadAllLines(log), l => l.EndsWith("HRESULT = 2."));
		}

		[Fact]
		public void ClickOnceRegistersPerUserByIdentityAndByPath()
		{
			OBDELIXLoaderSupport loader = new OBDELIXLoaderSupport();
			Assert.True(loader.ClickOnceRegistrationService(true, Identity, false, null));
			AssertRegistered();
			Assert.True(loader.ClickOnceRegistrationService_2(false, Identity, false, null, 0));
			AssertUnregistered();
			// Registers by file path; the assembly argument is accepted as either "Assembly" or
			// "assembly".
			Assert.True(loader.ClickOnceRegisterForComInterop(true, "Assembly", AddinPath, false, null));
			AssertRegistered();
			Assert.True(loader.ClickOnceRegisterForComInterop(false, "assembly", AddinPath, false, null));
			AssertUnregistered();
		}

		[Fact]
		public void ClickOnceFailureClosesTheProgressThenThrows()
		{
			OBDELIXLoaderSupport loader = new OBDELIXLoaderSupport();
			int closed = 0;
			// Each failing call invokes closeProgress once before it throws, which gives 2. The
			// path failure keeps the FileNotFoundException as the inner exception.
			EventHandler closeProgress = delegate { closed++; };
			ApplicationException error = Assert.Throws<ApplicationException>(() =>
				loader.ClickOnceRegisterForComInterop(true, "assembly", Path.Combine(folder, "missing.dll"), false, closeProgress));
			Assert.IsType<FileNotFoundException>(error.InnerException);
			Assert.Throws<ApplicationException>(() => loader.ClickOnceRegistrationService(true, "", false, closeProgress));
			Assert.Equal(2, closed);
		}
	}
}
