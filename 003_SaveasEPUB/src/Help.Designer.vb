<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Help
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Help))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtAboutText = New System.Windows.Forms.TextBox()
        Me.btnEmailFeedback = New System.Windows.Forms.Button()
        Me.btnReleaseNotes = New System.Windows.Forms.Button()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.btnHelpDocs = New System.Windows.Forms.Button()
        Me.OpenHelpDocDialog = New System.Windows.Forms.OpenFileDialog()
        Me.txtPagesTotal = New System.Windows.Forms.TextBox()
        Me.txtFilesTotal = New System.Windows.Forms.TextBox()
        Me.btnLicenses = New System.Windows.Forms.Button()
        Me.btnLog = New System.Windows.Forms.Button()
        Me.btnAboutDAISY = New System.Windows.Forms.Button()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtAboutText
        '
        resources.ApplyResources(Me.txtAboutText, "txtAboutText")
        Me.txtAboutText.Name = "txtAboutText"
        Me.txtAboutText.ReadOnly = True
        '
        'btnEmailFeedback
        '
        resources.ApplyResources(Me.btnEmailFeedback, "btnEmailFeedback")
        Me.btnEmailFeedback.Name = "btnEmailFeedback"
        Me.btnEmailFeedback.UseVisualStyleBackColor = True
        '
        'btnReleaseNotes
        '
        resources.ApplyResources(Me.btnReleaseNotes, "btnReleaseNotes")
        Me.btnReleaseNotes.Name = "btnReleaseNotes"
        Me.btnReleaseNotes.UseVisualStyleBackColor = True
        '
        'picLogo
        '
        resources.ApplyResources(Me.picLogo, "picLogo")
        Me.picLogo.Name = "picLogo"
        Me.picLogo.TabStop = False
        '
        'btnHelpDocs
        '
        resources.ApplyResources(Me.btnHelpDocs, "btnHelpDocs")
        Me.btnHelpDocs.Name = "btnHelpDocs"
        Me.btnHelpDocs.UseVisualStyleBackColor = True
        '
        'OpenHelpDocDialog
        '
        Me.OpenHelpDocDialog.FileName = "OpenHelpDocDialog"
        '
        'txtPagesTotal
        '
        Me.txtPagesTotal.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtPagesTotal, "txtPagesTotal")
        Me.txtPagesTotal.Name = "txtPagesTotal"
        Me.txtPagesTotal.ReadOnly = True
        '
        'txtFilesTotal
        '
        Me.txtFilesTotal.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtFilesTotal, "txtFilesTotal")
        Me.txtFilesTotal.Name = "txtFilesTotal"
        Me.txtFilesTotal.ReadOnly = True
        '
        'btnLicenses
        '
        resources.ApplyResources(Me.btnLicenses, "btnLicenses")
        Me.btnLicenses.Name = "btnLicenses"
        Me.btnLicenses.UseVisualStyleBackColor = True
        '
        'btnLog
        '
        resources.ApplyResources(Me.btnLog, "btnLog")
        Me.btnLog.Name = "btnLog"
        Me.btnLog.UseVisualStyleBackColor = True
        '
        'btnAboutDAISY
        '
        resources.ApplyResources(Me.btnAboutDAISY, "btnAboutDAISY")
        Me.btnAboutDAISY.Name = "btnAboutDAISY"
        Me.btnAboutDAISY.UseVisualStyleBackColor = True
        '
        'Help
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOK
        Me.Controls.Add(Me.btnAboutDAISY)
        Me.Controls.Add(Me.btnLog)
        Me.Controls.Add(Me.btnLicenses)
        Me.Controls.Add(Me.txtFilesTotal)
        Me.Controls.Add(Me.txtPagesTotal)
        Me.Controls.Add(Me.btnHelpDocs)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnReleaseNotes)
        Me.Controls.Add(Me.txtAboutText)
        Me.Controls.Add(Me.btnEmailFeedback)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Help"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As Button
    Friend WithEvents txtAboutText As TextBox
    Friend WithEvents btnEmailFeedback As Button
    Friend WithEvents btnReleaseNotes As Button
    Friend WithEvents picLogo As PictureBox
    Friend WithEvents btnHelpDocs As Button
    Friend WithEvents OpenHelpDocDialog As OpenFileDialog
    Friend WithEvents txtPagesTotal As TextBox
    Friend WithEvents txtFilesTotal As TextBox
    Friend WithEvents btnLicenses As Button
    Friend WithEvents btnLog As Button
    Friend WithEvents btnAboutDAISY As Button
End Class
