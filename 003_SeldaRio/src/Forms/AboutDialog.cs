using System;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
	public 
	partial class AboutDialog
	{
		public void RefreshAssemblys()
		{
			ListViewAssamblies.Items.Clear();
			var grpApplication = ListViewAssamblies.Groups.Add("Application", "Application");
			var grpSystem = ListViewAssamblies.Groups.Add("System", "System");
			var grpResources = ListViewAssamblies.Groups.Add("Resources", "Resources");

      
			foreach (var ass in AppDomain.CurrentDomain.GetAssemblies())
			{
				ListViewItem item;

				if (ass.GetName().Name.ToLower().EndsWith("resources"))
				{
					item = ListViewAssamblies.Items.Add(ass.GetName().Name);
					item.Group = grpResources;
					item.SubItems.Add(ass.GetName().Version.ToString());
					item.SubItems.Add(ass.ImageRuntimeVersion);
          item.SubItems.Add(ass.GetName().CultureInfo.ToString());
				}
				else if (ass.GetName().Name.Contains("System.") ||
				         ass.GetName().Name.Contains("Microsoft.") ||
				         ass.GetName().Name == "System" ||
				         ass.GetName().Name.Contains("mscorlib") ||
				         ass.GetName().Name.Contains("vshost"))
				{
					item = ListViewAssamblies.Items.Add(ass.GetName().Name);
					item.Group = grpSystem;
					item.SubItems.Add(ass.GetName().Version.ToString());
					item.SubItems.Add(ass.ImageRuntimeVersion);
				}
				else
				{
					item = ListViewAssamblies.Items.Add(ass.GetName().Name);
					item.Group = grpApplication;
					item.SubItems.Add(ass.GetName().Version.ToString());
					item.SubItems.Add(ass.ImageRuntimeVersion);
				}

				item.Tag = ass;
			}
			ListViewAssamblies.Sorting = SortOrder.Descending;
			ListViewAssamblies.Sort();
		}


		public void RefreshGeneral()
		{
			Text = String.Format("Info {0}",
				My.MyProject.Application.Info.Title != "" ? My.MyProject.Application.Info.Title : System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName));
			LabelProductName.Text =  My.MyProject.Application.Info.ProductName;
			LabelVersion.Text =  String.Format("Version {0}", My.MyProject.Application.Info.Version.ToString());
			LabelCopyright.Text =  My.MyProject.Application.Info.Copyright;
			LabelCompanyName.Text =  My.MyProject.Application.Info.CompanyName;
			TextBoxDescription.Text = My.MyProject.Application.Info.Description;
#if (DEBUG)
			Text += " (Debug)";
#endif
		}


		public void RefreshHostInfo()
		{
      ListViewHostInfo.Items.Clear();
      var sizeConverter = new SeldaRio.Converters.ByteSizeConverter(); 

			var grpGeneral = ListViewHostInfo.Groups.Add("General", "General");
			var grpMemory = ListViewHostInfo.Groups.Add("Memory", "Memory");
			var grpOSInfo = ListViewHostInfo.Groups.Add("Operating System", "Operating System");

			ListViewItem item;
			item = ListViewHostInfo.Items.Add("Host Name");
			item.SubItems.Add("" + My.MyProject.Computer.Name);
			item.Group = grpGeneral;

			item = ListViewHostInfo.Items.Add("User Name");
			item.SubItems.Add("" + My.MyProject.User.Name);
			item.Group = grpGeneral;

			item = ListViewHostInfo.Items.Add("CLR Version");
			item.SubItems.Add("" + Environment.Version.ToString());
			item.Group = grpGeneral;


			item = ListViewHostInfo.Items.Add("Application Memory");
      sizeConverter.FromBytes(Environment.WorkingSet);
      item.SubItems.Add("" + sizeConverter.toStringDezimal());
			item.Group = grpMemory;

			item = ListViewHostInfo.Items.Add("Available Memory");
      sizeConverter.FromBytes(checked((long) My.MyProject.Computer.Info.AvailablePhysicalMemory));
      item.SubItems.Add("" + sizeConverter.toStringDezimal());
			item.Group = grpMemory;

			item = ListViewHostInfo.Items.Add("Total Memory");
      sizeConverter.FromBytes(checked((long)My.MyProject.Computer.Info.TotalPhysicalMemory));
      item.SubItems.Add("" + sizeConverter.toStringDezimal());
			item.Group = grpMemory;


			item = ListViewHostInfo.Items.Add("OS Name");
			item.SubItems.Add("" + My.MyProject.Computer.Info.OSFullName);
			item.Group = grpOSInfo;

			item = ListViewHostInfo.Items.Add("OS Platform");
			item.SubItems.Add("" + My.MyProject.Computer.Info.OSPlatform);
			item.Group = grpOSInfo;

			item = ListViewHostInfo.Items.Add("OS Version");
			item.SubItems.Add("" +Environment.OSVersion.ToString());
			item.Group = grpOSInfo;
		}


		public AboutDialog()
		{
			InitializeComponent();
		}


		public AboutDialog(string additionalCopyright):this()
		{
			TextBoxThirdParty.Text = TextBoxThirdParty.Text + "\r\n" + additionalCopyright;
		}


		private void TabPageAssamblys_Enter(object sender, System.EventArgs e)
		{
			RefreshAssemblys();
		}

		private void TabPageGeneral_Enter(object sender, System.EventArgs e)
		{
			RefreshGeneral();
		}

		private void TabPageHostInfo_Enter(object sender, System.EventArgs e)
		{
			RefreshHostInfo();
		}

		private void ListViewAssamblies_DoubleClick(object sender, EventArgs e)
		{
			if (ListViewAssamblies.SelectedItems.Count > 0)
			{
				var propertyGrid = new PropertyGridDialog(ListViewAssamblies.SelectedItems[0].Tag);
				propertyGrid.ShowDialog();
			}
		}
	}
}
