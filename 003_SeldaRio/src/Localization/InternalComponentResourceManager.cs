/*
 * Resolves localized resources for one component type. It first looks for a culture-specific
 * resource embedded under that type's namespace, and only then defers to
 * ComponentResourceManager's standard satellite-assembly lookup. The type passed to the
 * constructor is kept and scopes the manifest lookups in both methods.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Resources;
using static SeldaRio.My.MyProject;

namespace SeldaRio.Localization
{
	internal class InternalComponentResourceManager : ComponentResourceManager
	{

		private Type _contextTypeInfo;
		private CultureInfo _neutralResourcesCulture;

		public InternalComponentResourceManager(Type t) : base(t)
		{
			this._contextTypeInfo = t;
		}

		public CultureInfo GetAplicableCulture()
		{
			var CurrentCulture = Application.UICulture;
			var resourceFileName = GetResourceFileName(CurrentCulture);
			var ManifestStream = MainAssembly.GetManifestResourceStream(this._contextTypeInfo, resourceFileName);
			if ((ManifestStream != null))
			{
				return CurrentCulture;
			}
			// GetSatelliteAssembly throws when no satellite exists for the culture, so the
			// exception signals the fallback. A specific culture such as de-AT is then retried as
			// its parent, de. A neutral culture goes straight to the entry assembly's declared
			// neutral language.
			try
			{
				Assembly ThisAssembly = this._contextTypeInfo.Assembly.GetSatelliteAssembly(CurrentCulture);
				return CurrentCulture;
			}
			catch (Exception)
			{
				if (CurrentCulture.IsNeutralCulture)
				{
					return ResourceManager.GetNeutralResourcesLanguage(Assembly.GetEntryAssembly());
				}
				CurrentCulture = CurrentCulture.Parent;
				try
				{
					Assembly ThisAssembly = this._contextTypeInfo.Assembly.GetSatelliteAssembly(CurrentCulture);
					return CurrentCulture;
				}
				catch (Exception)
				{
					return ResourceManager.GetNeutralResourcesLanguage(Assembly.GetEntryAssembly());
				}
			}
		}

		protected override ResourceSet InternalGetResourceSet(CultureInfo culture, bool createIfNotExists, bool tryParents)
		{
			var resourceFileName = GetResourceFileName(culture);
			var resSet = default(ResourceSet);
			var currDir = Assembly.GetEntryAssembly();
			var stream = currDir.GetManifestResourceStream(this._contextTypeInfo, resourceFileName);
			if ((stream != null))
			{
				resSet = new ResourceSet(stream);
			}
			else
			{
				resSet = base.InternalGetResourceSet(culture, createIfNotExists, tryParents);
			}
			return resSet;
		}
	}
}
