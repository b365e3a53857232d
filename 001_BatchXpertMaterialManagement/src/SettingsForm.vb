''' <summary>
''' Lets the user change the tree view and detail view fonts and the tree icon size, and writes each
''' change straight into My.Settings as it is made. Load copies the stored values into the controls.
''' OK persists them, and the default button resets them. Any change to the detail view font also
''' resizes both ribbon fonts to one point larger.
''' </summary>
Public Class SettingsForm

    Private Sub SettingsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSetting()
    End Sub

    Private Sub LoadSetting()
        ' NumericUpDown.Value is Decimal, hence CDec. Assigning a different value raises the
        ' ValueChanged handlers below, so loading can write the same sizes back into My.Settings.
        numericUpDownTVFontSize.Value = CDec(My.Settings.TreeViewFont.Size)
        numericUpDownDVFontSize.Value = CDec(My.Settings.DetailViewFont.Size)
        ' The icon size is stored as the combo's item index, and the handler below writes the
        ' index back unchanged.
        comboBoxTVIconSize.SelectedIndex = CInt(My.Settings.TreeViewImageSize)
    End Sub


    ''' <summary>
    ''' The form has no control box, so this button and OK are the only ways out. Every edit already
    ''' sits in My.Settings, and Reset replaces it with the defaults, which the next start does not
    ''' upgrade again.
    ''' </summary>
    Private Sub ButtonDefault_Click(sender As Object, e As EventArgs) Handles buttonDefault.Click
        My.Settings.Reset()
        My.Settings.UpgradeRequired = False
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        My.Settings.Save()
        Me.Close()
    End Sub

    Private Sub ButtonSelectTVFont_Click(sender As Object, e As EventArgs) Handles buttonSelectTVFont.Click
        ' The dialog opens on the current setting. Cancel keeps that setting, and OK replaces the
        ' whole font, not just its size.
        fontDialog.Font = My.Settings.TreeViewFont
        If fontDialog.ShowDialog() = DialogResult.OK Then
            My.Settings.TreeViewFont = fontDialog.Font
        End If
    End Sub

    Private Sub ButtonDVFont_Click(sender As Object, e As EventArgs) Handles buttonDVFont.Click
        fontDialog.Font = My.Settings.DetailViewFont
        If fontDialog.ShowDialog() = DialogResult.OK Then
            My.Settings.DetailViewFont = fontDialog.Font
            ' The ribbon fonts keep their own families and follow only the size; a detail font of
            ' 9 gives ribbon fonts of 10.
            My.Settings.RibbonFont = New Font(My.Settings.RibbonFont.FontFamily.Name, fontDialog.Font.Size + 1)
            My.Settings.RibbonTabFont = New Font(My.Settings.RibbonTabFont.FontFamily.Name, fontDialog.Font.Size + 1)
        End If
    End Sub

    Private Sub NumericUpDownTVFontSize_ValueChanged(sender As Object, e As EventArgs) Handles numericUpDownTVFontSize.ValueChanged
        ' Only the family name carries over from the old font. The size comes from the spinner,
        ' converted from Decimal to Single.
        My.Settings.TreeViewFont = New Font(My.Settings.TreeViewFont.FontFamily.Name, numericUpDownTVFontSize.Value)
    End Sub

    Private Sub NumericUpDownDVFontSize_ValueChanged(sender As Object, e As EventArgs) Handles numericUpDownDVFontSize.ValueChanged
        My.Settings.DetailViewFont = New Font(My.Settings.DetailViewFont.FontFamily.Name, numericUpDownDVFontSize.Value)
        My.Settings.RibbonFont = New Font(My.Settings.RibbonFont.FontFamily.Name, numericUpDownDVFontSize.Value + 1)
        My.Settings.RibbonTabFont = New Font(My.Settings.RibbonTabFont.FontFamily.Name, numericUpDownDVFontSize.Value + 1)
    End Sub


    Private Sub ComboBoxTVIconSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboBoxTVIconSize.SelectedIndexChanged
        My.Settings.TreeViewImageSize = comboBoxTVIconSize.SelectedIndex
    End Sub
End Class
