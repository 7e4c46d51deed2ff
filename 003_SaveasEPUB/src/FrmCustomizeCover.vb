Imports System.IO

''' <summary>
''' Cover designer shown by ConversionChoices.btnCoverDesigner_Click. It edits the two cover texts
''' and the LastCover* settings that SharedCode.AddTextToCoverImage is given. OK stores them and
''' returns OK; Cancel leaves them as they were.
''' </summary>
Public Class FrmCustomizeCover

    ' The LastCoverTextPosition values AddTextToCoverImage knows, in the order of cboPosition's items.
    Private ReadOnly coverTextPositions() As String = {"Full", "TopHalf", "TopTwoThirds", "BottomTwoThirds", "BottomHalf"}

    Private Sub FrmCustomizeCover_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged

        ' The caller shows the same instance each time, so the controls are filled from the current
        ' values whenever it appears; whatever a cancelled visit typed is thrown away.
        If Not Me.Visible Then Exit Sub

        txtText1.Text = FrmWordToEPUB.EPUBCoverText1
        txtText2.Text = FrmWordToEPUB.EPUBCoverText2
        cboText1Size.Text = My.Settings.LastCoverText1Size
        cboText2Size.Text = My.Settings.LastCoverText2Size

        If cboFont.Items.Count = 0 Then
            Using installedFonts As New System.Drawing.Text.InstalledFontCollection
                For Each thisFamily As FontFamily In installedFonts.Families
                    cboFont.Items.Add(thisFamily.Name)
                Next
            End Using
        End If
        cboFont.Text = My.Settings.LastCoverTextFont

        ' A value the lists do not hold shows as the first item, which AddTextToCoverImage treats alike.
        cboJustification.SelectedIndex = Math.Max(0, cboJustification.Items.IndexOf(My.Settings.LastCoverTextJustification))
        cboPosition.SelectedIndex = Math.Max(0, Array.IndexOf(coverTextPositions, My.Settings.LastCoverTextPosition))

        btnTextColor.BackColor = ColorTranslator.FromHtml(My.Settings.LastCoverTextColor)
        btnBackgroundColor.BackColor = ColorTranslator.FromHtml(My.Settings.LastCoverBackgroundColor)

        ' Only "Color" gives a plain background in AddTextToCoverImage; anything else uses the image.
        If My.Settings.LastCoverImageOrColor = "Color" Then
            radColor.Checked = True
        Else
            radImage.Checked = True
        End If
        txtBackgroundImage.Text = FrmWordToEPUB.EPUBCoverBackgroundImage

    End Sub

    Private Sub btnTextColor_Click(sender As Object, e As EventArgs) Handles btnTextColor.Click
        dlgColor.Color = btnTextColor.BackColor
        If dlgColor.ShowDialog() = DialogResult.OK Then btnTextColor.BackColor = dlgColor.Color
    End Sub

    Private Sub btnBackgroundColor_Click(sender As Object, e As EventArgs) Handles btnBackgroundColor.Click
        dlgColor.Color = btnBackgroundColor.BackColor
        If dlgColor.ShowDialog() = DialogResult.OK Then
            btnBackgroundColor.BackColor = dlgColor.Color
            radColor.Checked = True
        End If
    End Sub

    Private Sub btnBrowseBackgroundImage_Click(sender As Object, e As EventArgs) Handles btnBrowseBackgroundImage.Click
        dlgBrowseBackgroundImage.Filter = "Images|*.png;*.jpg"
        dlgBrowseBackgroundImage.Title = My.Resources.SelectABackgroundImage
        dlgBrowseBackgroundImage.FileName = ""
        If File.Exists(txtBackgroundImage.Text) Then dlgBrowseBackgroundImage.InitialDirectory = Path.GetDirectoryName(txtBackgroundImage.Text)
        If dlgBrowseBackgroundImage.ShowDialog() = DialogResult.OK Then
            txtBackgroundImage.Text = dlgBrowseBackgroundImage.FileName
            radImage.Checked = True
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        FrmWordToEPUB.EPUBCoverText1 = txtText1.Text
        FrmWordToEPUB.EPUBCoverText2 = txtText2.Text
        ' The caller draws on FrmWordToEPUB.EPUBCoverBackgroundImage; the setting brings it back at the next start.
        FrmWordToEPUB.EPUBCoverBackgroundImage = txtBackgroundImage.Text

        My.Settings.LastCoverText1Size = cboText1Size.Text
        My.Settings.LastCoverText2Size = cboText2Size.Text
        My.Settings.LastCoverTextFont = cboFont.Text
        My.Settings.LastCoverTextJustification = CStr(cboJustification.SelectedItem)
        My.Settings.LastCoverTextPosition = coverTextPositions(cboPosition.SelectedIndex)
        My.Settings.LastCoverTextColor = HtmlColor(btnTextColor.BackColor)
        My.Settings.LastCoverBackgroundColor = HtmlColor(btnBackgroundColor.BackColor)
        If radColor.Checked Then
            My.Settings.LastCoverImageOrColor = "Color"
        Else
            My.Settings.LastCoverImageOrColor = "Image"
        End If
        My.Settings.LastCoverBackgroundImage = txtBackgroundImage.Text
        My.Settings.Save()

        ' From now on the choices dialog draws the cover from EPUBCoverText1/2, not its title and creator boxes.
        ConversionChoices.UserChangedCustomCoverImageOptions = True

        ' The designer gives this button DialogResult OK, so ShowDialog returns OK.
        Me.Close()

    End Sub

    Private Shared Function HtmlColor(thisColor As Color) As String
        ' "#RRGGBB", the form the settings hold and MagickColor reads.
        Return String.Format("#{0:X2}{1:X2}{2:X2}", thisColor.R, thisColor.G, thisColor.B)
    End Function

End Class
