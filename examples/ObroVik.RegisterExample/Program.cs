using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using ObroVik.Deployment;

namespace ObroVik.RegisterExample
{
	/// <summary>
	/// The add-in this example registers: a COM-visible class with a Guid and a ProgId.
	/// </summary>
	[ComVisible(true), Guid("3F2B8C1E-5D47-4A9B-9C61-0E8D2A7B4F10"), ProgId("ObroVik.RegisterExample.Addin")]
	public class Addin
	{
	}

	/// <summary>
	/// Does the setup program's part: registers its own assembly per user through
	/// OBDELIXRegistrator.RegisterAssembly, prints the keys written, and unregisters it.
	/// </summary>
	internal class Program
	{
		private static void Main()
		{
			// RegisterAssembly lowercases its whole command line, so the add-in is copied to a
			// folder whose path is lowercase, as it is on a case-insensitive file system.
			string folder = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "obrovik-example");
			System.IO.Directory.CreateDirectory(folder);
			System.IO.File.Copy(typeof(Program).Assembly.Location, System.IO.Path.Combine(folder, "addin.exe"), true);
			string setup = System.IO.Path.Combine(folder, "setup.exe");
			OBDELIXRegistrator registrator = new OBDELIXRegistrator();
			string error = registrator.RegisterAssembly(setup + ";/install=addin.exe;/privileges=user");
			Console.WriteLine(error ?? "Registered.");
			Print(Registry.CurrentUser, @"Software\Classes\CLSID\{3F2B8C1E-5D47-4A9B-9C61-0E8D2A7B4F10}");
			Print(Registry.CurrentUser, @"Software\Classes\ObroVik.RegisterExample.Addin");
			error = registrator.RegisterAssembly(setup + ";/uninstall=addin.exe;/privileges=user");
			Console.WriteLine(error ?? "Unregistered.");
			Console.WriteLine("CLSID key left: " + (Registry.CurrentUser.OpenSubKey(@"Software\Classes\CLSID\{3F2B8C1E-5D47-4A9B-9C61-0E8D2A7B4F10}") != null));
		}

		private static void Print(RegistryKey root, string path)
		{
			using (RegistryKey key = root.OpenSubKey(path))
			{
				Console.WriteLine(@"HKEY_CURRENT_USER\" + path);
				foreach (string name in key.GetValueNames())
				{
					Console.WriteLine("  " + (name.Length == 0 ? "(Default)" : name) + " = " + key.GetValue(name));
				}
				foreach (string sub in key.GetSubKeyNames())
				{
					Print(root, path + @"\" + sub);
				}
			}
		}
	}
}
