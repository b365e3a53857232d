namespace Velvibex.GaldaTia.Mds
{
	partial class ChartControl
	{
		private System.ComponentModel.IContainer components;

		protected override void Dispose(bool disposing)
		{
			if (disposing && !isDisposed)
			{
				Dispose();
				return;
			}
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChartControl));
			this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
			this.contextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.navigateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.zoomToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.dateTimeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.timeSpanToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.settingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.selectChannelsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.optionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.zoomToolStrip = new System.Windows.Forms.ToolStrip();
			this.zoomInToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
			this.yToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.xOnlyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.xAndYToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.zoomOutToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
			this.yOnlyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.xOnlyToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.xAndYToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.undoZoomToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.dateTimeToolStrip = new System.Windows.Forms.ToolStrip();
			this.timeSpanToolStrip = new System.Windows.Forms.ToolStrip();
			this.timeSpanComboBox = new System.Windows.Forms.ToolStripComboBox();
			this.navigateToolStrip = new System.Windows.Forms.ToolStrip();
			this.skipBackwardToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
			this.skipBackwardsToolStripTextBox = new System.Windows.Forms.ToolStripTextBox();
			this.seekBackwardToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
			this.seekBackwardsToolStripTextBox = new System.Windows.Forms.ToolStripTextBox();
			this.playToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.seekForwardToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
			this.seekForwardsToolStripTextBox = new System.Windows.Forms.ToolStripTextBox();
			this.skipForwardToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
			this.skipForwardsToolStripTextBox = new System.Windows.Forms.ToolStripTextBox();
			this.settingsToolStrip = new System.Windows.Forms.ToolStrip();
			this.selectChannelsToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.optionsToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.crosshairsToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.printToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.dumpToolStripButton = new System.Windows.Forms.ToolStripButton();
			this.menuPictureBox = new System.Windows.Forms.PictureBox();
			this.loadingPictureBox = new System.Windows.Forms.PictureBox();
			this.tChart1 = new Steema.TeeChart.TChart();
			this.toolStripContainer1.BottomToolStripPanel.SuspendLayout();
			this.toolStripContainer1.ContentPanel.SuspendLayout();
			this.toolStripContainer1.SuspendLayout();
			this.contextMenuStrip.SuspendLayout();
			this.zoomToolStrip.SuspendLayout();
			this.timeSpanToolStrip.SuspendLayout();
			this.navigateToolStrip.SuspendLayout();
			this.settingsToolStrip.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.menuPictureBox)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.loadingPictureBox)).BeginInit();
			this.SuspendLayout();
			// 
			// toolStripContainer1
			// 
			// 
			// toolStripContainer1.BottomToolStripPanel
			// 
			this.toolStripContainer1.BottomToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
			this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.zoomToolStrip);
			this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.dateTimeToolStrip);
			this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.timeSpanToolStrip);
			this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.navigateToolStrip);
			this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.settingsToolStrip);
			// 
			// toolStripContainer1.ContentPanel
			// 
			this.toolStripContainer1.ContentPanel.Controls.Add(this.menuPictureBox);
			this.toolStripContainer1.ContentPanel.Controls.Add(this.loadingPictureBox);
			this.toolStripContainer1.ContentPanel.Controls.Add(this.tChart1);
			resources.ApplyResources(this.toolStripContainer1.ContentPanel, "toolStripContainer1.ContentPanel");
			resources.ApplyResources(this.toolStripContainer1, "toolStripContainer1");
			// 
			// toolStripContainer1.LeftToolStripPanel
			// 
			this.toolStripContainer1.LeftToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
			this.toolStripContainer1.Name = "toolStripContainer1";
			// 
			// toolStripContainer1.RightToolStripPanel
			// 
			this.toolStripContainer1.RightToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
			// 
			// toolStripContainer1.TopToolStripPanel
			// 
			this.toolStripContainer1.TopToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
			// 
			// contextMenuStrip
			// 
			this.contextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.navigateToolStripMenuItem,
            this.zoomToolStripMenuItem,
            this.dateTimeToolStripMenuItem,
            this.timeSpanToolStripMenuItem,
            this.settingsToolStripMenuItem,
            this.toolStripSeparator1,
            this.selectChannelsToolStripMenuItem,
            this.optionsToolStripMenuItem,
            this.deleteToolStripMenuItem});
			this.contextMenuStrip.Name = "contextMenuStrip1";
			this.contextMenuStrip.ShowCheckMargin = true;
			this.contextMenuStrip.ShowImageMargin = false;
			resources.ApplyResources(this.contextMenuStrip, "contextMenuStrip");
			this.contextMenuStrip.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip_Opening);
			// 
			// navigateToolStripMenuItem
			// 
			this.navigateToolStripMenuItem.Checked = true;
			this.navigateToolStripMenuItem.CheckOnClick = true;
			this.navigateToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.navigateToolStripMenuItem.Name = "navigateToolStripMenuItem";
			resources.ApplyResources(this.navigateToolStripMenuItem, "navigateToolStripMenuItem");
			this.navigateToolStripMenuItem.Click += new System.EventHandler(this.navigateToolStripMenuItem_Click);
			// 
			// zoomToolStripMenuItem
			// 
			this.zoomToolStripMenuItem.Checked = true;
			this.zoomToolStripMenuItem.CheckOnClick = true;
			this.zoomToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.zoomToolStripMenuItem.Name = "zoomToolStripMenuItem";
			resources.ApplyResources(this.zoomToolStripMenuItem, "zoomToolStripMenuItem");
			this.zoomToolStripMenuItem.Click += new System.EventHandler(this.zoomToolStripMenuItem_Click);
			// 
			// dateTimeToolStripMenuItem
			// 
			this.dateTimeToolStripMenuItem.Checked = true;
			this.dateTimeToolStripMenuItem.CheckOnClick = true;
			this.dateTimeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.dateTimeToolStripMenuItem.Name = "dateTimeToolStripMenuItem";
			resources.ApplyResources(this.dateTimeToolStripMenuItem, "dateTimeToolStripMenuItem");
			this.dateTimeToolStripMenuItem.Click += new System.EventHandler(this.dateTimeToolStripMenuItem_Click);
			// 
			// timeSpanToolStripMenuItem
			// 
			this.timeSpanToolStripMenuItem.Checked = true;
			this.timeSpanToolStripMenuItem.CheckOnClick = true;
			this.timeSpanToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.timeSpanToolStripMenuItem.Name = "timeSpanToolStripMenuItem";
			resources.ApplyResources(this.timeSpanToolStripMenuItem, "timeSpanToolStripMenuItem");
			this.timeSpanToolStripMenuItem.Click += new System.EventHandler(this.timeSpanToolStripMenuItem_Click);
			// 
			// settingsToolStripMenuItem
			// 
			this.settingsToolStripMenuItem.Checked = true;
			this.settingsToolStripMenuItem.CheckOnClick = true;
			this.settingsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.settingsToolStripMenuItem.Name = "settingsToolStripMenuItem";
			resources.ApplyResources(this.settingsToolStripMenuItem, "settingsToolStripMenuItem");
			this.settingsToolStripMenuItem.Click += new System.EventHandler(this.settingsToolStripMenuItem_Click);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
			// 
			// selectChannelsToolStripMenuItem
			// 
			this.selectChannelsToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.selectChannelsToolStripMenuItem.Name = "selectChannelsToolStripMenuItem";
			resources.ApplyResources(this.selectChannelsToolStripMenuItem, "selectChannelsToolStripMenuItem");
			this.selectChannelsToolStripMenuItem.Click += new System.EventHandler(this.selectChannelsToolStripMenuItem_Click);
			// 
			// optionsToolStripMenuItem
			// 
			this.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem";
			resources.ApplyResources(this.optionsToolStripMenuItem, "optionsToolStripMenuItem");
			this.optionsToolStripMenuItem.Click += new System.EventHandler(this.optionsToolStripMenuItem_Click);
			// 
			// deleteToolStripMenuItem
			// 
			this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
			resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
			this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
			// 
			// zoomToolStrip
			// 
			resources.ApplyResources(this.zoomToolStrip, "zoomToolStrip");
			this.zoomToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.zoomInToolStripSplitButton,
            this.zoomOutToolStripSplitButton,
            this.undoZoomToolStripButton});
			this.zoomToolStrip.Name = "zoomToolStrip";
			this.zoomToolStrip.ShowItemToolTips = false;
			// 
			// zoomInToolStripSplitButton
			// 
			this.zoomInToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.zoomInToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.yToolStripMenuItem,
            this.xOnlyToolStripMenuItem,
            this.xAndYToolStripMenuItem});
			this.zoomInToolStripSplitButton.Image = Images.magnifier_zoom_inxy;
			resources.ApplyResources(this.zoomInToolStripSplitButton, "zoomInToolStripSplitButton");
			this.zoomInToolStripSplitButton.Name = "zoomInToolStripSplitButton";
			this.zoomInToolStripSplitButton.Tag = "xy";
			this.zoomInToolStripSplitButton.ButtonClick += new System.EventHandler(this.zoomInToolStripSplitButton_ButtonClick);
			this.zoomInToolStripSplitButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.zoomInToolStripSplitButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// yToolStripMenuItem
			// 
			this.yToolStripMenuItem.Image = Images.magnifier_zoom_iny;
			this.yToolStripMenuItem.Name = "yToolStripMenuItem";
			resources.ApplyResources(this.yToolStripMenuItem, "yToolStripMenuItem");
			this.yToolStripMenuItem.Tag = "y";
			// 
			// xOnlyToolStripMenuItem
			// 
			this.xOnlyToolStripMenuItem.Image = Images.magnifier_zoom_inx;
			this.xOnlyToolStripMenuItem.Name = "xOnlyToolStripMenuItem";
			resources.ApplyResources(this.xOnlyToolStripMenuItem, "xOnlyToolStripMenuItem");
			this.xOnlyToolStripMenuItem.Tag = "x";
			// 
			// xAndYToolStripMenuItem
			// 
			this.xAndYToolStripMenuItem.Image = Images.magnifier_zoom_inxy;
			this.xAndYToolStripMenuItem.Name = "xAndYToolStripMenuItem";
			resources.ApplyResources(this.xAndYToolStripMenuItem, "xAndYToolStripMenuItem");
			this.xAndYToolStripMenuItem.Tag = "xy";
			// 
			// zoomOutToolStripSplitButton
			// 
			this.zoomOutToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.zoomOutToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.yOnlyToolStripMenuItem,
            this.xOnlyToolStripMenuItem1,
            this.xAndYToolStripMenuItem1});
			this.zoomOutToolStripSplitButton.Image = Images.magifier_zoom_outxy;
			resources.ApplyResources(this.zoomOutToolStripSplitButton, "zoomOutToolStripSplitButton");
			this.zoomOutToolStripSplitButton.Name = "zoomOutToolStripSplitButton";
			this.zoomOutToolStripSplitButton.Tag = "xy";
			this.zoomOutToolStripSplitButton.ButtonClick += new System.EventHandler(this.zoomOutToolStripSplitButton_ButtonClick);
			this.zoomOutToolStripSplitButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.zoomOutToolStripSplitButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// yOnlyToolStripMenuItem
			// 
			this.yOnlyToolStripMenuItem.Image = Images.magifier_zoom_outy;
			this.yOnlyToolStripMenuItem.Name = "yOnlyToolStripMenuItem";
			resources.ApplyResources(this.yOnlyToolStripMenuItem, "yOnlyToolStripMenuItem");
			this.yOnlyToolStripMenuItem.Tag = "y";
			// 
			// xOnlyToolStripMenuItem1
			// 
			this.xOnlyToolStripMenuItem1.Image = Images.magifier_zoom_outx;
			this.xOnlyToolStripMenuItem1.Name = "xOnlyToolStripMenuItem1";
			resources.ApplyResources(this.xOnlyToolStripMenuItem1, "xOnlyToolStripMenuItem1");
			this.xOnlyToolStripMenuItem1.Tag = "x";
			// 
			// xAndYToolStripMenuItem1
			// 
			this.xAndYToolStripMenuItem1.Image = Images.magifier_zoom_outxy;
			this.xAndYToolStripMenuItem1.Name = "xAndYToolStripMenuItem1";
			resources.ApplyResources(this.xAndYToolStripMenuItem1, "xAndYToolStripMenuItem1");
			this.xAndYToolStripMenuItem1.Tag = "xy";
			// 
			// undoZoomToolStripButton
			// 
			this.undoZoomToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.undoZoomToolStripButton.Image = Images.magnifier;
			resources.ApplyResources(this.undoZoomToolStripButton, "undoZoomToolStripButton");
			this.undoZoomToolStripButton.Name = "undoZoomToolStripButton";
			this.undoZoomToolStripButton.Click += new System.EventHandler(this.undoZoomToolStripButton_Click);
			this.undoZoomToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.undoZoomToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// dateTimeToolStrip
			// 
			resources.ApplyResources(this.dateTimeToolStrip, "dateTimeToolStrip");
			this.dateTimeToolStrip.Name = "dateTimeToolStrip";
			this.dateTimeToolStrip.ShowItemToolTips = false;
			// 
			// timeSpanToolStrip
			// 
			resources.ApplyResources(this.timeSpanToolStrip, "timeSpanToolStrip");
			this.timeSpanToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.timeSpanComboBox});
			this.timeSpanToolStrip.Name = "timeSpanToolStrip";
			this.timeSpanToolStrip.ShowItemToolTips = false;
			// 
			// timeSpanComboBox
			// 
			this.timeSpanComboBox.Name = "timeSpanComboBox";
			resources.ApplyResources(this.timeSpanComboBox, "timeSpanComboBox");
			this.timeSpanComboBox.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.timeSpanComboBox.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// navigateToolStrip
			// 
			this.navigateToolStrip.CanOverflow = false;
			resources.ApplyResources(this.navigateToolStrip, "navigateToolStrip");
			this.navigateToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.skipBackwardToolStripSplitButton,
            this.seekBackwardToolStripSplitButton,
            this.playToolStripButton,
            this.seekForwardToolStripSplitButton,
            this.skipForwardToolStripSplitButton});
			this.navigateToolStrip.Name = "navigateToolStrip";
			this.navigateToolStrip.ShowItemToolTips = false;
			// 
			// skipBackwardToolStripSplitButton
			// 
			this.skipBackwardToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.skipBackwardToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.skipBackwardsToolStripTextBox});
			this.skipBackwardToolStripSplitButton.Image = Images.media_skip_backward;
			resources.ApplyResources(this.skipBackwardToolStripSplitButton, "skipBackwardToolStripSplitButton");
			this.skipBackwardToolStripSplitButton.Name = "skipBackwardToolStripSplitButton";
			this.skipBackwardToolStripSplitButton.Tag = "1";
			this.skipBackwardToolStripSplitButton.ButtonClick += new System.EventHandler(this.skipBackwardToolStripSplitButton_ButtonClick);
			this.skipBackwardToolStripSplitButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.skipBackwardToolStripSplitButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// skipBackwardsToolStripTextBox
			// 
			resources.ApplyResources(this.skipBackwardsToolStripTextBox, "skipBackwardsToolStripTextBox");
			this.skipBackwardsToolStripTextBox.Name = "skipBackwardsToolStripTextBox";
			// 
			// seekBackwardToolStripSplitButton
			// 
			this.seekBackwardToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.seekBackwardToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.seekBackwardsToolStripTextBox});
			this.seekBackwardToolStripSplitButton.Image = Images.media_seek_backward;
			resources.ApplyResources(this.seekBackwardToolStripSplitButton, "seekBackwardToolStripSplitButton");
			this.seekBackwardToolStripSplitButton.Name = "seekBackwardToolStripSplitButton";
			this.seekBackwardToolStripSplitButton.Tag = "1";
			this.seekBackwardToolStripSplitButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.seekBackwardToolStripSplitButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// seekBackwardsToolStripTextBox
			// 
			resources.ApplyResources(this.seekBackwardsToolStripTextBox, "seekBackwardsToolStripTextBox");
			this.seekBackwardsToolStripTextBox.Name = "seekBackwardsToolStripTextBox";
			// 
			// playToolStripButton
			// 
			this.playToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.playToolStripButton.Image = Images.media_playback_pause;
			resources.ApplyResources(this.playToolStripButton, "playToolStripButton");
			this.playToolStripButton.Name = "playToolStripButton";
			this.playToolStripButton.Click += new System.EventHandler(this.playToolStripButton_Click);
			this.playToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.playToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// seekForwardToolStripSplitButton
			// 
			this.seekForwardToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.seekForwardToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.seekForwardsToolStripTextBox});
			this.seekForwardToolStripSplitButton.Image = Images.media_seek_forward;
			resources.ApplyResources(this.seekForwardToolStripSplitButton, "seekForwardToolStripSplitButton");
			this.seekForwardToolStripSplitButton.Name = "seekForwardToolStripSplitButton";
			this.seekForwardToolStripSplitButton.Tag = "1";
			this.seekForwardToolStripSplitButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.seekForwardToolStripSplitButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// seekForwardsToolStripTextBox
			// 
			resources.ApplyResources(this.seekForwardsToolStripTextBox, "seekForwardsToolStripTextBox");
			this.seekForwardsToolStripTextBox.Name = "seekForwardsToolStripTextBox";
			// 
			// skipForwardToolStripSplitButton
			// 
			this.skipForwardToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.skipForwardToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.skipForwardsToolStripTextBox});
			this.skipForwardToolStripSplitButton.Image = Images.media_skip_forward;
			resources.ApplyResources(this.skipForwardToolStripSplitButton, "skipForwardToolStripSplitButton");
			this.skipForwardToolStripSplitButton.Name = "skipForwardToolStripSplitButton";
			this.skipForwardToolStripSplitButton.Tag = "1";
			this.skipForwardToolStripSplitButton.ButtonClick += new System.EventHandler(this.skipForwardToolStripSplitButton_ButtonClick);
			this.skipForwardToolStripSplitButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.skipForwardToolStripSplitButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// skipForwardsToolStripTextBox
			// 
			resources.ApplyResources(this.skipForwardsToolStripTextBox, "skipForwardsToolStripTextBox");
			this.skipForwardsToolStripTextBox.Name = "skipForwardsToolStripTextBox";
			// 
			// settingsToolStrip
			// 
			resources.ApplyResources(this.settingsToolStrip, "settingsToolStrip");
			this.settingsToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.selectChannelsToolStripButton,
            this.optionsToolStripButton,
            this.crosshairsToolStripButton,
            this.printToolStripButton,
            this.dumpToolStripButton});
			this.settingsToolStrip.Name = "settingsToolStrip";
			this.settingsToolStrip.ShowItemToolTips = false;
			// 
			// selectChannelsToolStripButton
			// 
			this.selectChannelsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.selectChannelsToolStripButton.Image = Images.table_row_insert;
			resources.ApplyResources(this.selectChannelsToolStripButton, "selectChannelsToolStripButton");
			this.selectChannelsToolStripButton.Name = "selectChannelsToolStripButton";
			this.selectChannelsToolStripButton.Click += new System.EventHandler(this.selectChannelsToolStripMenuItem_Click);
			this.selectChannelsToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.selectChannelsToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// optionsToolStripButton
			// 
			this.optionsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.optionsToolStripButton.Image = Images.preferences_system;
			resources.ApplyResources(this.optionsToolStripButton, "optionsToolStripButton");
			this.optionsToolStripButton.Name = "optionsToolStripButton";
			this.optionsToolStripButton.Click += new System.EventHandler(this.optionsToolStripMenuItem_Click);
			this.optionsToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.optionsToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// crosshairsToolStripButton
			// 
			this.crosshairsToolStripButton.CheckOnClick = true;
			this.crosshairsToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.crosshairsToolStripButton.Image = Images.ruler;
			resources.ApplyResources(this.crosshairsToolStripButton, "crosshairsToolStripButton");
			this.crosshairsToolStripButton.Name = "crosshairsToolStripButton";
			this.crosshairsToolStripButton.Click += new System.EventHandler(this.crosshairsToolStripButton_Click);
			this.crosshairsToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.crosshairsToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// printToolStripButton
			// 
			this.printToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.printToolStripButton.Image = Images.printer;
			resources.ApplyResources(this.printToolStripButton, "printToolStripButton");
			this.printToolStripButton.Name = "printToolStripButton";
			this.printToolStripButton.Click += new System.EventHandler(this.printToolStripButton_Click);
			this.printToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.printToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// dumpToolStripButton
			// 
			this.dumpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			resources.ApplyResources(this.dumpToolStripButton, "dumpToolStripButton");
			this.dumpToolStripButton.Name = "dumpToolStripButton";
			this.dumpToolStripButton.Click += new System.EventHandler(this.dumpToolStripButton_Click);
			this.dumpToolStripButton.MouseEnter += new System.EventHandler(this.ToolStripItem_MouseEnter);
			this.dumpToolStripButton.MouseLeave += new System.EventHandler(this.ToolStripItem_MouseLeave);
			// 
			// menuPictureBox
			// 
			resources.ApplyResources(this.menuPictureBox, "menuPictureBox");
			this.menuPictureBox.BackColor = System.Drawing.Color.Transparent;
			this.menuPictureBox.Image = Images.menu;
			this.menuPictureBox.Name = "menuPictureBox";
			this.menuPictureBox.TabStop = false;
			this.menuPictureBox.Click += new System.EventHandler(this.menuPictureBox_Click);
			// 
			// loadingPictureBox
			// 
			resources.ApplyResources(this.loadingPictureBox, "loadingPictureBox");
			this.loadingPictureBox.BackColor = System.Drawing.Color.Transparent;
			this.loadingPictureBox.Image = Images.loading;
			this.loadingPictureBox.Name = "loadingPictureBox";
			this.loadingPictureBox.TabStop = false;
			// 
			// tChart1
			// 
			this.tChart1.Aspect.View3D = false;
			this.tChart1.Aspect.ZOffset = 0D;
			this.tChart1.Axes.Bottom.Automatic = false;
			this.tChart1.Axes.Bottom.AutomaticMaximum = false;
			this.tChart1.Axes.Bottom.AutomaticMinimum = false;
			this.tChart1.Axes.Bottom.Maximum = 24D;
			this.tChart1.Axes.Bottom.Minimum = 0D;
			this.tChart1.Axes.Bottom.Ticks.Visible = false;
			this.tChart1.Axes.Bottom.Title.Transparent = true;
			this.tChart1.Axes.Depth.Title.Transparent = true;
			this.tChart1.Axes.DepthTop.Title.Transparent = true;
			this.tChart1.Axes.Left.Automatic = false;
			this.tChart1.Axes.Left.AutomaticMaximum = false;
			this.tChart1.Axes.Left.AutomaticMinimum = false;
			this.tChart1.Axes.Left.Maximum = 35000D;
			this.tChart1.Axes.Left.Minimum = -35000D;
			this.tChart1.Axes.Left.Title.Transparent = true;
			this.tChart1.Axes.Right.Title.Transparent = true;
			this.tChart1.Axes.Top.Title.Transparent = true;
			resources.ApplyResources(this.tChart1, "tChart1");
			this.tChart1.Legend.AutoSize = false;
			this.tChart1.Legend.CheckBoxes = true;
			this.tChart1.Legend.CurrentPage = false;
			this.tChart1.Legend.FontSeriesColor = true;
			this.tChart1.Legend.LegendStyle = Steema.TeeChart.LegendStyles.Series;
			this.tChart1.Legend.Symbol.WidthUnits = Steema.TeeChart.LegendSymbolSize.Pixels;
			this.tChart1.Name = "tChart1";
			this.tChart1.Panel.Bevel.ColorOne = System.Drawing.Color.Blue;
			this.tChart1.Panel.Bevel.ColorTwo = System.Drawing.Color.Blue;
			this.tChart1.Panel.Bevel.Width = 0;
			this.tChart1.Panel.MarginBottom = 17D;
			this.tChart1.Panel.MarginLeft = 21D;
			this.tChart1.Panel.MarginRight = 21D;
			this.tChart1.Panel.MarginTop = 17D;
			this.tChart1.Panel.MarginUnits = Steema.TeeChart.PanelMarginUnits.Pixels;
			this.tChart1.Layout += new System.Windows.Forms.LayoutEventHandler(this.tChart1_Layout);
			// 
			// ChartControl
			// 
			this.AllowDrop = true;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.toolStripContainer1);
			this.DoubleBuffered = true;
			this.Name = "ChartControl";
			this.Load += new System.EventHandler(this.ChartControl_Load);
			this.toolStripContainer1.BottomToolStripPanel.ResumeLayout(false);
			this.toolStripContainer1.BottomToolStripPanel.PerformLayout();
			this.toolStripContainer1.ContentPanel.ResumeLayout(false);
			this.toolStripContainer1.ResumeLayout(false);
			this.toolStripContainer1.PerformLayout();
			this.contextMenuStrip.ResumeLayout(false);
			this.zoomToolStrip.ResumeLayout(false);
			this.zoomToolStrip.PerformLayout();
			this.timeSpanToolStrip.ResumeLayout(false);
			this.timeSpanToolStrip.PerformLayout();
			this.navigateToolStrip.ResumeLayout(false);
			this.navigateToolStrip.PerformLayout();
			this.settingsToolStrip.ResumeLayout(false);
			this.settingsToolStrip.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.menuPictureBox)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.loadingPictureBox)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.ToolStripContainer toolStripContainer1;
		private System.Windows.Forms.ToolStripSplitButton zoomInToolStripSplitButton;
		private System.Windows.Forms.ToolStripSplitButton zoomOutToolStripSplitButton;
		private System.Windows.Forms.ToolStripButton undoZoomToolStripButton;
		private System.Windows.Forms.ToolStripSplitButton skipBackwardToolStripSplitButton;
		private System.Windows.Forms.ToolStripSplitButton seekBackwardToolStripSplitButton;
		private System.Windows.Forms.ToolStripButton playToolStripButton;
		private System.Windows.Forms.ToolStripSplitButton seekForwardToolStripSplitButton;
		private System.Windows.Forms.ToolStripSplitButton skipForwardToolStripSplitButton;
		private Steema.TeeChart.TChart tChart1;
		private System.Windows.Forms.ToolStripMenuItem xOnlyToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem xAndYToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem yToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem yOnlyToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem xOnlyToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem xAndYToolStripMenuItem1;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip;
		private System.Windows.Forms.ToolStripMenuItem zoomToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem dateTimeToolStripMenuItem;
		private System.Windows.Forms.ToolStripComboBox timeSpanComboBox;
		private System.Windows.Forms.ToolStripMenuItem timeSpanToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem navigateToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripMenuItem selectChannelsToolStripMenuItem;
		private System.Windows.Forms.PictureBox loadingPictureBox;
		private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
		private System.Windows.Forms.ToolStripTextBox skipBackwardsToolStripTextBox;
		private System.Windows.Forms.ToolStripTextBox seekBackwardsToolStripTextBox;
		private System.Windows.Forms.ToolStripTextBox seekForwardsToolStripTextBox;
		private System.Windows.Forms.ToolStripTextBox skipForwardsToolStripTextBox;
		private System.Windows.Forms.ToolStripMenuItem optionsToolStripMenuItem;
		private System.Windows.Forms.ToolStripButton selectChannelsToolStripButton;
		private System.Windows.Forms.ToolStripButton optionsToolStripButton;
		private System.Windows.Forms.ToolStripMenuItem settingsToolStripMenuItem;
		private System.Windows.Forms.ToolStripButton crosshairsToolStripButton;
		private System.Windows.Forms.PictureBox menuPictureBox;
		public System.Windows.Forms.ToolStrip navigateToolStrip;
		public System.Windows.Forms.ToolStrip zoomToolStrip;
		public System.Windows.Forms.ToolStrip dateTimeToolStrip;
		public System.Windows.Forms.ToolStrip timeSpanToolStrip;
		public System.Windows.Forms.ToolStrip settingsToolStrip;
		private System.Windows.Forms.ToolStripButton printToolStripButton;
		private System.Windows.Forms.ToolStripButton dumpToolStripButton;
	}
}
