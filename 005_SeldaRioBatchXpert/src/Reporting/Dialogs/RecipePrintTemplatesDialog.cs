/*
 * Lists recipe report templates from RecipeReport.RtfRecipeReportTemplateProvider, lets the user
 * edit the selected ones, and writes the default templates out as file templates. Showing the form
 * runs RecipeRefreshListView, which shows either the list or a read-only text box, depending on
 * whether file-based templates exist. The button handlers catch any exception and report it in an
 * ExceptionDialog instead of letting it escape.
 */
using System;
using System.Windows.Forms;
using SeldaRio.BatchXpert.Reporting.Core;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.BatchXpert.Reporting.Dialogs
{
    public partial class RecipePrintTemplatesDialog
    {
        /// <summary>
        /// Created on the first refresh that finds no templates, then kept and only shown or
        /// hidden.
        /// </summary>
        private TextBox _recipeTextBox;

        public RecipePrintTemplatesDialog()
        {
            Shown += PrintTemplatesDialog_Shown;
            _recipeTextBox = null;
            // InitializeComponent assigns the buttons through the designer properties, whose
            // setters hook up the Click handlers.
            InitializeComponent();
        }

        private void ErrorHandler(Exception ex)
        {
            new global::SeldaRio.Forms.ExceptionDialog(ex).ShowDialog();
        }

        private void ErrorHandler(Exception ex, string Message)
        {
            new global::SeldaRio.Forms.ExceptionDialog(ex, Message).ShowDialog();
        }

        private void ToolStripButtonEdit_Click(object sender, EventArgs e)
        {
            try
            {
                // With no selection nothing happens. Items whose Tag is not a ReportTemplateBase
                // are skipped.
                if (ListViewTemplatesRecipe.SelectedItems.Count > 0)
                {
                    foreach (ListViewItem item in ListViewTemplatesRecipe.SelectedItems)
                    {
                        ReportTemplateBase temp = item.Tag as ReportTemplateBase;
                        if (temp != null)
                        {
                            temp.Edit();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        private void ToolStripButtonDefault_Click(object sender, EventArgs e)
        {
            try
            {
                // Confirmation is asked only when file templates already exist. Any answer other
                // than Yes returns before anything is written.
                if ((RecipeTemplatesAvailable()))
                {
                    if (Interaction.MsgBox(TemplateOverwriteMessage.ToString(), MsgBoxStyle.YesNo) != MsgBoxResult.Yes)
                        return;
                }

                RecipeCreateDefaultTemplates();

                // Reloads the list so the freshly saved templates appear.
                RecipeRefreshListView();
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        private void PrintTemplatesDialog_Shown(object sender, EventArgs e)
        {
            RecipeRefreshListView();
        }

        public void RecipeRefreshListView()
        {
            // Clearing first keeps repeated refreshes from duplicating entries.
            ListViewTemplatesRecipe.Items.Clear();
            if ((RecipeTemplatesAvailable()))
            {
                foreach (ReportTemplateBase template in RecipeReport.RtfRecipeReportTemplateProvider.GetTemplates())
                {
                    // The Tag holds the template itself, which the Edit handler reads back from
                    // the selected item.
                    ListViewTemplatesRecipe.Items.Add(template.TemplateName).Tag = template;
                    template.Load();
                }
                // The text box is still null if templates existed on the first refresh.
                if (_recipeTextBox != null)
                    _recipeTextBox.Visible = false;
                ListViewTemplatesRecipe.Visible = true;
            }
            else
            {
                if (_recipeTextBox == null)
                {
                    _recipeTextBox = new TextBox();
                    _recipeTextBox.Text = NoTemplatesText.ToString();
                    _recipeTextBox.Multiline = true;
                    _recipeTextBox.ReadOnly = true;
                    _recipeTextBox.Dock = DockStyle.Fill;
                    // Added to the list view's parent and docked to fill it, so it takes the
                    // list's place while the list is hidden.
                    ListViewTemplatesRecipe.Parent.Controls.Add(_recipeTextBox);
                }
                _recipeTextBox.Visible = true;
                ListViewTemplatesRecipe.Visible = false;
            }
        }

        private bool RecipeTemplatesAvailable()
        {
            return RecipeReport.RtfRecipeReportTemplateProvider.FileBaseTemplatesAvailable();
        }

        private void RecipeCreateDefaultTemplates()
        {
            // Each default template is loaded, and its report, name and Rtf are copied into a new
            // RtfFileTemplate, which is then saved.
            foreach (Core.Rtf.RtfTemplate template in RecipeReport.RtfRecipeReportTemplateProvider.GetDefaultTemplates())
            {
                template.Load();
                Core.Rtf.RtfFileTemplate fileTemplate = new Core.Rtf.RtfFileTemplate(template.Report, template.TemplateName);
                fileTemplate.Rtf = template.Rtf;
                fileTemplate.Save();
            }
        }
    }
}
