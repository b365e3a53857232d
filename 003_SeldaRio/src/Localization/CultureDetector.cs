using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Resources;
using static SeldaRio.My.MyProject;

namespace SeldaRio.Localization
{
	/// <summary>
	/// Detects available languages/cultures for localized application
	/// </summary>
	public class CultureDetector : ResourceManager
	{

		private static List<CultureInfo> Cultures;
		/// <summary>
		/// Creates a new Culture detector
		/// </summary>
		public CultureDetector() : base()
		{
		}

		/// <summary>
		/// The first call builds the list and caches it in a static field. Later calls return that
		/// same instance, so changes a caller makes to it show up for everyone.
		/// </summary>
		public static List<CultureInfo> GetAvailableCultures()
		{
			if ((CultureDetector.Cultures != null))
			{
				return CultureDetector.Cultures;
			}
			CultureDetector.Cultures = new List<CultureInfo>();
			//Get a list of resource files in the application folder. If we find more 
			//than one then we have additional cultures
			Assembly RootAssembly = Assembly.GetEntryAssembly();
			// A resource name with no dot yields the whole name as the culture string. Names such
			// as "App.Form1" fail in the CultureInfo constructor and are skipped by the empty
			// catch.
			string[] resFiles = RootAssembly.GetManifestResourceNames();
			foreach (string f in resFiles)
			{
				//Each .NET resource file has the .resources ending.
				//The file names have the following format
				//[AssemblyName].[filename].[cultureinfo].resources
				//For example, for German language - MainApp.MainApp.de.resources
				if (f.ToLower().EndsWith(".resources"))
				{
					//Remove the ending .resources
					string resFile = f.Remove(f.LastIndexOf(".resources"));
					//We are going to extract the language culture info string from
					//the filename. The language info is the last extension if the filename
					try
					{
						//Remove the file extension
						string lang = resFile.Substring(resFile.LastIndexOf(".") + 1);
						//Try to create a culture object associated with the language
						//If the CultureInfo object construction does not fail
						//we found a valid culture info and we add it to the list.
						CultureInfo temp = new CultureInfo(lang);
						// This check relies on CultureInfo equality, so a culture found by several
						// sources is listed once.
						if (Cultures.Contains(temp) == false)
						{
							CultureDetector.Cultures.Add(temp);
						}
					}
					catch (Exception ex)
					{
					}
				}
			}
			//We could also have some assemblies (localized resources)
			//to provide additional cultures
			//Check the bin directory of the application to look for culture
			//subdirectories and detect additional cultures by loading the subdir
			//names as CulutreInfo objects
			CultureInfo neutralRsrc = ResourceManager.GetNeutralResourcesLanguage(Assembly.GetEntryAssembly());
			// An invariant neutral language is left out, since it names no real language.
			if ((neutralRsrc.Equals(CultureInfo.InvariantCulture) == false))
			{
				//Add our native language resource to the list
				if ((CultureDetector.Cultures.Contains(neutralRsrc) == false))
				{
					CultureDetector.Cultures.Add(neutralRsrc);
				}
			}

			foreach (string Dir in Microsoft.VisualBasic.FileIO.FileSystem.GetDirectories(AppDomain.CurrentDomain.BaseDirectory))
			{
				try
				{
					// Only the last path segment is used, e.g. "C:\App\de-DE" gives "de-DE".
					// Folders that are not culture names throw and are ignored.
					string StringCultureInfo = Dir.Remove(0, Dir.LastIndexOf("\\") + 1);
					CultureInfo CurrentCultureInfo = CultureInfo.GetCultureInfo(StringCultureInfo);
					//Try to load the resource and if success
					//[assuming the resource filename has the same name as the 
					//assembly - gui.resources.dll) then add the parsed culture info in the list
					if ((CultureDetector.Cultures.Contains(CurrentCultureInfo) == false))
					{
						CultureDetector.Cultures.Add(CurrentCultureInfo);
					}
				}
				catch (Exception ex)
				{
				}
			}
			return CultureDetector.Cultures;
		}
	}
}
