''' <summary>
''' Edits the tree-view font, detail-view font and tree-view icon size, and writes each change into
''' My.Settings as soon as a control changes. On load, the stored values are pushed into the
''' controls, and their change handlers rebuild the fonts. OK persists the settings with Save.
''' Default calls Reset, which drops the unsaved edits, and then closes. The detail-view size also
''' sets the ribbon and ribbon-tab fonts one point larger.
''' </summary>
Public Class SettingsForm

    Private Sub SettingsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadSetting()
    End Sub

    Private Sub LoadSetting()
        ' Setting Value raises ValueChanged, which rebuilds the font from family, size and style.
        ' A size outside the control's range throws.
        numericUpDownTVFontSize.Value = My.Settings.TreeViewFont.Size
        numericUpDownDVFontSize.Value = My.Settings.DetailViewFont.Size
        ' The stored size is used as the list index, so the item order must match the stored
        ' values; for example, 2 selects the third item.
        comboBoxTVIconSize.SelectedIndex = CInt(My.Settings.TreeViewImageSize)
    End Sub

    Private Sub ButtonDefault_Click(sender As Object, e As EventArgs) Handles buttonDefault.Click
        ' The defaults are not to be replaced by an earlier version's settings at the next start.
        My.Settings.Reset()
        My.Settings.UpgradeRequired = False
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        My.Settings.Save()
        Me.Close()
    End Sub
    Private Sub ButtonSelectTVFont_Click(sender As Object, e As EventArgs) Handles buttonSelectTVFont.Click
        ' Seeding the dialog with the current font means OK starts from it and Cancel changes
        ' nothing.
        fontDialog.Font = My.Settings.TreeViewFont
        If fontDialog.ShowDialog() = DialogResult.OK Then
            My.Settings.TreeViewFont = fontDialog.Font
            ' The spinner's handler rebuilds the font with the dialog's family and style at this
            ' size.
            numericUpDownTVFontSize.Value = CDec(fontDialog.Font.Size)
        End If

    End Sub

    Private Sub ButtonDVFont_Click(sender As Object, e As EventArgs) Handles buttonDVFont.Click
        fontDialog.Font = My.Settings.DetailViewFont
        If fontDialog.ShowDialog() = DialogResult.OK Then
            My.Settings.DetailViewFont = fontDialog.Font
            numericUpDownDVFontSize.Value = CDec(fontDialog.Font.Size)
            ' This repeats the size handler's work, because ValueChanged does not fire when the
            ' chosen size equals the spinner's value.
            My.Settings.RibbonFont = New Font(My.Settings.RibbonFont.FontFamily.Name, fontDialog.Font.Size + 1)
            My.Settings.RibbonTabFont = New Font(My.Settings.RibbonTabFont.FontFamily.Name, fontDialog.Font.Size + 1)
        End If

    End Sub

    Private Sub NumericUpDownTVFontSize_ValueChanged(sender As Object, e As EventArgs) Handles numericUpDownTVFontSize.ValueChanged
        ' A Bold 9 font with the spinner at 11 becomes Bold 11.
        My.Settings.TreeViewFont = New Font(My.Settings.TreeViewFont.FontFamily.Name, CSng(numericUpDownTVFontSize.Value), My.Settings.TreeViewFont.Style)
    End Sub

    Private Sub NumericUpDownDVFontSize_ValueChanged(sender As Object, e As EventArgs) Handles numericUpDownDVFontSize.ValueChanged
        My.Settings.DetailViewFont = New Font(My.Settings.DetailViewFont.FontFamily.Name, CSng(numericUpDownDVFontSize.Value), My.Settings.DetailViewFont.Style)
        ' The ribbon fonts lose any style, and the size is bumped before conversion, so 8.5
        ' becomes 9.5.
        My.Settings.RibbonFont = New Font(My.Settings.RibbonFont.FontFamily.Name, CSng(numericUpDownDVFontSize.Value + 1))
        My.Settings.RibbonTabFont = New Font(My.Settings.RibbonTabFont.FontFamily.Name, CSng(numericUpDownDVFontSize.Value + 1))
    End Sub

    Private Sub ComboBoxTVIconSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboBoxTVIconSize.SelectedIndexChanged
        ' Stores the index as the value, the reverse of the load step.
        My.Settings.TreeViewImageSize = comboBoxTVIconSize.SelectedIndex
    End Sub
End Class
