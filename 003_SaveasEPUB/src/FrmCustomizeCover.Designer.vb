<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCustomizeCover
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblText1 = New System.Windows.Forms.Label()
        Me.txtText1 = New System.Windows.Forms.TextBox()
        Me.lblText1Size = New System.Windows.Forms.Label()
        Me.cboText1Size = New System.Windows.Forms.ComboBox()
        Me.lblText2 = New System.Windows.Forms.Label()
        Me.txtText2 = New System.Windows.Forms.TextBox()
        Me.lblText2Size = New System.Windows.Forms.Label()
        Me.cboText2Size = New System.Windows.Forms.ComboBox()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.cboFont = New System.Windows.Forms.ComboBox()
        Me.lblJustification = New System.Windows.Forms.Label()
        Me.cboJustification = New System.Windows.Forms.ComboBox()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.cboPosition = New System.Windows.Forms.ComboBox()
        Me.lblTextColor = New System.Windows.Forms.Label()
        Me.btnTextColor = New System.Windows.Forms.Button()
        Me.lblBackground = New System.Windows.Forms.Label()
        Me.radImage = New System.Windows.Forms.RadioButton()
        Me.txtBackgroundImage = New System.Windows.Forms.TextBox()
        Me.btnBrowseBackgroundImage = New System.Windows.Forms.Button()
        Me.radColor = New System.Windows.Forms.RadioButton()
        Me.btnBackgroundColor = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.dlgBrowseBackgroundImage = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'lblText1
        '
        Me.lblText1.AutoSize = True
        Me.lblText1.Location = New System.Drawing.Point(12, 15)
        Me.lblText1.Name = "lblText1"
        Me.lblText1.TabIndex = 0
        Me.lblText1.Text = "Title text:"
        '
        'txtText1
        '
        Me.txtText1.Location = New System.Drawing.Point(120, 12)
        Me.txtText1.Name = "txtText1"
        Me.txtText1.Size = New System.Drawing.Size(280, 20)
        Me.txtText1.TabIndex = 1
        '
        'lblText1Size
        '
        Me.lblText1Size.AutoSize = True
        Me.lblText1Size.Location = New System.Drawing.Point(12, 42)
        Me.lblText1Size.Name = "lblText1Size"
        Me.lblText1Size.TabIndex = 2
        Me.lblText1Size.Text = "Title size:"
        '
        'cboText1Size
        '
        Me.cboText1Size.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboText1Size.FormattingEnabled = True
        Me.cboText1Size.Items.AddRange(New Object() {"Auto", "36", "48", "60", "72", "96", "120", "144", "180", "240"})
        Me.cboText1Size.Location = New System.Drawing.Point(120, 39)
        Me.cboText1Size.Name = "cboText1Size"
        Me.cboText1Size.Size = New System.Drawing.Size(80, 21)
        Me.cboText1Size.TabIndex = 3
        '
        'lblText2
        '
        Me.lblText2.AutoSize = True
        Me.lblText2.Location = New System.Drawing.Point(12, 69)
        Me.lblText2.Name = "lblText2"
        Me.lblText2.TabIndex = 4
        Me.lblText2.Text = "Author text:"
        '
        'txtText2
        '
        Me.txtText2.Location = New System.Drawing.Point(120, 66)
        Me.txtText2.Name = "txtText2"
        Me.txtText2.Size = New System.Drawing.Size(280, 20)
        Me.txtText2.TabIndex = 5
        '
        'lblText2Size
        '
        Me.lblText2Size.AutoSize = True
        Me.lblText2Size.Location = New System.Drawing.Point(12, 96)
        Me.lblText2Size.Name = "lblText2Size"
        Me.lblText2Size.TabIndex = 6
        Me.lblText2Size.Text = "Author size:"
        '
        'cboText2Size
        '
        Me.cboText2Size.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboText2Size.FormattingEnabled = True
        Me.cboText2Size.Items.AddRange(New Object() {"Auto", "36", "48", "60", "72", "96", "120", "144", "180", "240"})
        Me.cboText2Size.Location = New System.Drawing.Point(120, 93)
        Me.cboText2Size.Name = "cboText2Size"
        Me.cboText2Size.Size = New System.Drawing.Size(80, 21)
        Me.cboText2Size.TabIndex = 7
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(12, 123)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.TabIndex = 8
        Me.lblFont.Text = "Font:"
        '
        'cboFont
        '
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cboFont.FormattingEnabled = True
        Me.cboFont.Location = New System.Drawing.Point(120, 120)
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(200, 21)
        Me.cboFont.Sorted = True
        Me.cboFont.TabIndex = 9
        '
        'lblJustification
        '
        Me.lblJustification.AutoSize = True
        Me.lblJustification.Location = New System.Drawing.Point(12, 150)
        Me.lblJustification.Name = "lblJustification"
        Me.lblJustification.TabIndex = 10
        Me.lblJustification.Text = "Justification:"
        '
        'cboJustification
        '
        Me.cboJustification.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboJustification.FormattingEnabled = True
        Me.cboJustification.Items.AddRange(New Object() {"Left", "Center", "Right"})
        Me.cboJustification.Location = New System.Drawing.Point(120, 147)
        Me.cboJustification.Name = "cboJustification"
        Me.cboJustification.Size = New System.Drawing.Size(120, 21)
        Me.cboJustification.TabIndex = 11
        '
        'lblPosition
        '
        Me.lblPosition.AutoSize = True
        Me.lblPosition.Location = New System.Drawing.Point(12, 177)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.TabIndex = 12
        Me.lblPosition.Text = "Text position:"
        '
        'cboPosition
        '
        Me.cboPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPosition.FormattingEnabled = True
        Me.cboPosition.Items.AddRange(New Object() {"Full cover", "Top half", "Top two thirds", "Bottom two thirds", "Bottom half"})
        Me.cboPosition.Location = New System.Drawing.Point(120, 174)
        Me.cboPosition.Name = "cboPosition"
        Me.cboPosition.Size = New System.Drawing.Size(160, 21)
        Me.cboPosition.TabIndex = 13
        '
        'lblTextColor
        '
        Me.lblTextColor.AutoSize = True
        Me.lblTextColor.Location = New System.Drawing.Point(12, 205)
        Me.lblTextColor.Name = "lblTextColor"
        Me.lblTextColor.TabIndex = 14
        Me.lblTextColor.Text = "Text color:"
        '
        'btnTextColor
        '
        Me.btnTextColor.AccessibleName = "Text color"
        Me.btnTextColor.BackColor = System.Drawing.Color.White
        Me.btnTextColor.Location = New System.Drawing.Point(120, 200)
        Me.btnTextColor.Name = "btnTextColor"
        Me.btnTextColor.Size = New System.Drawing.Size(50, 23)
        Me.btnTextColor.TabIndex = 15
        Me.btnTextColor.UseVisualStyleBackColor = False
        '
        'lblBackground
        '
        Me.lblBackground.AutoSize = True
        Me.lblBackground.Location = New System.Drawing.Point(12, 235)
        Me.lblBackground.Name = "lblBackground"
        Me.lblBackground.TabIndex = 16
        Me.lblBackground.Text = "Background:"
        '
        'radImage
        '
        Me.radImage.AutoSize = True
        Me.radImage.Location = New System.Drawing.Point(120, 233)
        Me.radImage.Name = "radImage"
        Me.radImage.TabIndex = 17
        Me.radImage.TabStop = True
        Me.radImage.Text = "Image"
        Me.radImage.UseVisualStyleBackColor = True
        '
        'txtBackgroundImage
        '
        Me.txtBackgroundImage.Location = New System.Drawing.Point(190, 232)
        Me.txtBackgroundImage.Name = "txtBackgroundImage"
        Me.txtBackgroundImage.ReadOnly = True
        Me.txtBackgroundImage.Size = New System.Drawing.Size(175, 20)
        Me.txtBackgroundImage.TabIndex = 18
        '
        'btnBrowseBackgroundImage
        '
        Me.btnBrowseBackgroundImage.AccessibleName = "Browse for a background image"
        Me.btnBrowseBackgroundImage.Location = New System.Drawing.Point(370, 230)
        Me.btnBrowseBackgroundImage.Name = "btnBrowseBackgroundImage"
        Me.btnBrowseBackgroundImage.Size = New System.Drawing.Size(30, 23)
        Me.btnBrowseBackgroundImage.TabIndex = 19
        Me.btnBrowseBackgroundImage.Text = "..."
        Me.btnBrowseBackgroundImage.UseVisualStyleBackColor = True
        '
        'radColor
        '
        Me.radColor.AutoSize = True
        Me.radColor.Location = New System.Drawing.Point(120, 263)
        Me.radColor.Name = "radColor"
        Me.radColor.TabIndex = 20
        Me.radColor.TabStop = True
        Me.radColor.Text = "Color"
        Me.radColor.UseVisualStyleBackColor = True
        '
        'btnBackgroundColor
        '
        Me.btnBackgroundColor.AccessibleName = "Background color"
        Me.btnBackgroundColor.BackColor = System.Drawing.Color.White
        Me.btnBackgroundColor.Location = New System.Drawing.Point(190, 258)
        Me.btnBackgroundColor.Name = "btnBackgroundColor"
        Me.btnBackgroundColor.Size = New System.Drawing.Size(50, 23)
        Me.btnBackgroundColor.TabIndex = 21
        Me.btnBackgroundColor.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(244, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 22
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(325, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgColor
        '
        Me.dlgColor.FullOpen = True
        '
        'FrmCustomizeCover
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(412, 331)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnBackgroundColor)
        Me.Controls.Add(Me.radColor)
        Me.Controls.Add(Me.btnBrowseBackgroundImage)
        Me.Controls.Add(Me.txtBackgroundImage)
        Me.Controls.Add(Me.radImage)
        Me.Controls.Add(Me.lblBackground)
        Me.Controls.Add(Me.btnTextColor)
        Me.Controls.Add(Me.lblTextColor)
        Me.Controls.Add(Me.cboPosition)
        Me.Controls.Add(Me.lblPosition)
        Me.Controls.Add(Me.cboJustification)
        Me.Controls.Add(Me.lblJustification)
        Me.Controls.Add(Me.cboFont)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.cboText2Size)
        Me.Controls.Add(Me.lblText2Size)
        Me.Controls.Add(Me.txtText2)
        Me.Controls.Add(Me.lblText2)
        Me.Controls.Add(Me.cboText1Size)
        Me.Controls.Add(Me.lblText1Size)
        Me.Controls.Add(Me.txtText1)
        Me.Controls.Add(Me.lblText1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCustomizeCover"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cover Designer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblText1 As System.Windows.Forms.Label
    Friend WithEvents txtText1 As System.Windows.Forms.TextBox
    Friend WithEvents lblText1Size As System.Windows.Forms.Label
    Friend WithEvents cboText1Size As System.Windows.Forms.ComboBox
    Friend WithEvents lblText2 As System.Windows.Forms.Label
    Friend WithEvents txtText2 As System.Windows.Forms.TextBox
    Friend WithEvents lblText2Size As System.Windows.Forms.Label
    Friend WithEvents cboText2Size As System.Windows.Forms.ComboBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents cboFont As System.Windows.Forms.ComboBox
    Friend WithEvents lblJustification As System.Windows.Forms.Label
    Friend WithEvents cboJustification As System.Windows.Forms.ComboBox
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents cboPosition As System.Windows.Forms.ComboBox
    Friend WithEvents lblTextColor As System.Windows.Forms.Label
    Friend WithEvents btnTextColor As System.Windows.Forms.Button
    Friend WithEvents lblBackground As System.Windows.Forms.Label
    Friend WithEvents radImage As System.Windows.Forms.RadioButton
    Friend WithEvents txtBackgroundImage As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseBackgroundImage As System.Windows.Forms.Button
    Friend WithEvents radColor As System.Windows.Forms.RadioButton
    Friend WithEvents btnBackgroundColor As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents dlgBrowseBackgroundImage As System.Windows.Forms.OpenFileDialog
End Class
