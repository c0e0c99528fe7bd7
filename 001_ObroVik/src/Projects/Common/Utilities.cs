using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Xml;
using Microsoft.Win32;

namespace ObroVik.Projects.Common
{
	/// <summary>
	/// String helpers and the COM registration of add-in assemblies.
	/// </summary>
	[ComVisible(false)]
	public class Utilities
	{
		public static readonly Utilities Instance = new Utilities();

		/// <summary>
		/// Position of value in text, case-sensitive; -1 when it is not there.
		/// </summary>
		public static int IndexOfOBDELIXString(string text, string value)
		{
			return text.IndexOf(value, StringComparison.Ordinal);
		}

		/// <summary>
		/// Equality ignoring case.
		/// </summary>
		public static bool CompareOBDELIXStrings(string a, string b)
		{
			return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// True where the system has a 64-bit registry view beside the 32-bit one; isWow64 tells
		/// whether this process is a 32-bit one on such a system.
		/// </summary>
		public static bool CheckSystemWow64Support(ref bool isWow64)
		{
			isWow64 = Environment.Is64BitOperatingSystem && !Environment.Is64BitProcess;
			return Environment.Is64BitOperatingSystem;
		}

		/// <summary>
		/// The log folder that the loader manifest names in the logFolder attribute of its
		/// loaderSettings element; empty where there is no manifest or no folder in it.
		/// </summary>
		public static string GetLoaderLogPath(string manifestPath)
		{
			if (!File.Exists(manifestPath))
			{
				return string.Empty;
			}
			XmlDocument manifest = new XmlDocument();
			manifest.Load(manifestPath);
			XmlElement settings = manifest.SelectSingleNode("//loaderSettings") as XmlElement;
			return settings == null ? string.Empty : settings.GetAttribute("logFolder");
		}

		/// <summary>
		/// Writes the keys a COM class needs for each public COM-visible class of the assembly that
		/// has a Guid, then calls the assembly's [ComRegisterFunction] methods, as regasm does.
		/// </summary>
		public void RegisterAssembly(Assembly assembly, bool setCodeBase, bool admin, OBDELIXTargetRegistryHive hive, bool callRegisterFunctions)
		{
			using (RegistryKey classes = OpenClasses(admin, hive))
			{
				foreach (Type type in GetComClasses(assembly))
				{
					string clsid = "CLSID\\" + ClsidOf(type);
					string progId = GetProgId(type);
					using (RegistryKey key = classes.CreateSubKey(clsid))
					{
						key.SetValue(string.Empty, type.FullName);
						using (RegistryKey server = key.CreateSubKey("InprocServer32"))
						{
							server.SetValue(string.Empty, "mscoree.dll");
							server.SetValue("ThreadingModel", "Both");
							server.SetValue("Class", type.FullName);
							server.SetValue("Assembly", assembly.FullName);
							server.SetValue("RuntimeVersion", assembly.ImageRuntimeVersion);
							if (setCodeBase)
							{
								server.SetValue("CodeBase", assembly.CodeBase);
							}
						}
						using (RegistryKey progIdKey = key.CreateSubKey("ProgId"))
						{
							progIdKey.SetValue(string.Empty, progId);
						}
					}
					using (RegistryKey key = classes.CreateSubKey(progId))
					{
						key.SetValue(string.Empty, type.FullName);
						using (RegistryKey clsidKey = key.CreateSubKey("CLSID"))
						{
							clsidKey.SetValue(string.Empty, ClsidOf(type));
						}
					}
					if (callRegisterFunctions)
					{
						CallComFunctions(type, typeof(ComRegisterFunctionAttribute), admin);
					}
				}
			}
		}

		/// <summary>
		/// Calls the assembly's [ComUnregisterFunction] methods and removes the keys that
		/// RegisterAssembly writes. Keys that are already gone are skipped when ignoreMissing is set.
		/// </summary>
		public void UnregisterAssembly(Assembly assembly, bool admin, OBDELIXTargetRegistryHive hive, bool callUnregisterFunctions, bool ignoreMissing)
		{
			using (RegistryKey classes = OpenClasses(admin, hive))
			{
				foreach (Type type in GetComClasses(assembly))
				{
					if (callUnregisterFunctions)
					{
						CallComFunctions(type, typeof(ComUnregisterFunctionAttribute), admin);
					}
					classes.DeleteSubKeyTree("CLSID\\" + ClsidOf(type), !ignoreMissing);
					classes.DeleteSubKeyTree(GetProgId(type), !ignoreMissing);
				}
			}
		}

		private static RegistryKey OpenClasses(bool admin, OBDELIXTargetRegistryHive hive)
		{
			RegistryView view = hive == OBDELIXTargetRegistryHive.trh64Bits ? RegistryView.Registry64 : RegistryView.Registry32;
			using (RegistryKey root = RegistryKey.OpenBaseKey(admin ? RegistryHive.LocalMachine : RegistryHive.CurrentUser, view))
			{
				return root.CreateSubKey(@"Software\Classes");
			}
		}

		private static System.Collections.Generic.IEnumerable<Type> GetComClasses(Assembly assembly)
		{
			foreach (Type type in assembly.GetExportedTypes())
			{
				if (type.IsClass && !type.IsAbstract && Attribute.IsDefined(type, typeof(GuidAttribute), false) && IsComVisible(type))
				{
					yield return type;
				}
			}
		}

		private static bool IsComVisible(Type type)
		{
			ComVisibleAttribute visible = (ComVisibleAttribute)Attribute.GetCustomAttribute(type, typeof(ComVisibleAttribute), false)
				?? (ComVisibleAttribute)Attribute.GetCustomAttribute(type.Assembly, typeof(ComVisibleAttribute));
			return visible == null || visible.Value;
		}

		private static string ClsidOf(Type type)
		{
			return type.GUID.ToString("B").ToUpperInvariant();
		}

		private static string GetProgId(Type type)
		{
			ProgIdAttribute progId = (ProgIdAttribute)Attribute.GetCustomAttribute(type, typeof(ProgIdAttribute), false);
			return progId == null ? type.FullName : progId.Value;
		}

		/// <summary>
		/// Calls the static methods marked with the attribute in the class and its bases, handing
		/// each the type or, where it takes a string, the class's key.
		/// </summary>
		private static void CallComFunctions(Type type, Type attribute, bool admin)
		{
			string key = (admin ? "HKEY_LOCAL_MACHINE" : "HKEY_CURRENT_USER") + @"\Software\Classes\CLSID\" + ClsidOf(type);
			for (Type t = type; t != null; t = t.BaseType)
			{
				foreach (MethodInfo method in t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
				{
					if (method.IsDefined(attribute, false))
					{
						object argument = method.GetParameters()[0].ParameterType == typeof(string) ? (object)key : type;
						method.Invoke(null, new object[] { argument });
					}
				}
			}
		}
	}
}
