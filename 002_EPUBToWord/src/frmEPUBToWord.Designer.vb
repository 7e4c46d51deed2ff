<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmEPUBToWord
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEPUBToWord))
        Me.lblSource = New System.Windows.Forms.Label()
        Me.txtSourceFilename = New System.Windows.Forms.TextBox()
        Me.lblTargetFolder = New System.Windows.Forms.Label()
        Me.txtTargetFolder = New System.Windows.Forms.TextBox()
        Me.btnBrowseSource = New System.Windows.Forms.Button()
        Me.btnBrowseTargetFolder = New System.Windows.Forms.Button()
        Me.grpFrom = New System.Windows.Forms.GroupBox()
        Me.txtSourceFolder = New System.Windows.Forms.TextBox()
        Me.lblSourceFolder = New System.Windows.Forms.Label()
        Me.grpTo = New System.Windows.Forms.GroupBox()
        Me.txtTargetFilename = New System.Windows.Forms.TextBox()
        Me.lblTargetName = New System.Windows.Forms.Label()
        Me.txtAbout = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dlgBrowseFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dlgBrowseForEPUB = New System.Windows.Forms.OpenFileDialog()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.grpFrom.SuspendLayout()
        Me.grpTo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSource
        '
        resources.ApplyResources(Me.lblSource, "lblSource")
        Me.lblSource.Name = "lblSource"
        '
        'txtSourceFilename
        '
        resources.ApplyResources(Me.txtSourceFilename, "txtSourceFilename")
        Me.txtSourceFilename.Name = "txtSourceFilename"
        Me.txtSourceFilename.ReadOnly = True
        '
        'lblTargetFolder
        '
        resources.ApplyResources(Me.lblTargetFolder, "lblTargetFolder")
        Me.lblTargetFolder.Name = "lblTargetFolder"
        '
        'txtTargetFolder
        '
        resources.ApplyResources(Me.txtTargetFolder, "txtTargetFolder")
        Me.txtTargetFolder.Name = "txtTargetFolder"
        Me.txtTargetFolder.ReadOnly = True
        '
        'btnBrowseSource
        '
        resources.ApplyResources(Me.btnBrowseSource, "btnBrowseSource")
        Me.btnBrowseSource.Name = "btnBrowseSource"
        Me.btnBrowseSource.UseVisualStyleBackColor = True
        '
        'btnBrowseTargetFolder
        '
        resources.ApplyResources(Me.btnBrowseTargetFolder, "btnBrowseTargetFolder")
        Me.btnBrowseTargetFolder.Name = "btnBrowseTargetFolder"
        Me.btnBrowseTargetFolder.UseVisualStyleBackColor = True
        '
        'grpFrom
        '
        Me.grpFrom.Controls.Add(Me.txtSourceFolder)
        Me.grpFrom.Controls.Add(Me.lblSourceFolder)
        Me.grpFrom.Controls.Add(Me.txtSourceFilename)
        Me.grpFrom.Controls.Add(Me.lblSource)
        Me.grpFrom.Controls.Add(Me.btnBrowseSource)
        resources.ApplyResources(Me.grpFrom, "grpFrom")
        Me.grpFrom.Name = "grpFrom"
        Me.grpFrom.TabStop = False
        '
        'txtSourceFolder
        '
        resources.ApplyResources(Me.txtSourceFolder, "txtSourceFolder")
        Me.txtSourceFolder.Name = "txtSourceFolder"
        Me.txtSourceFolder.ReadOnly = True
        '
        'lblSourceFolder
        '
        resources.ApplyResources(Me.lblSourceFolder, "lblSourceFolder")
        Me.lblSourceFolder.Name = "lblSourceFolder"
        '
        'grpTo
        '
        Me.grpTo.Controls.Add(Me.txtTargetFilename)
        Me.grpTo.Controls.Add(Me.txtTargetFolder)
        Me.grpTo.Controls.Add(Me.lblTargetFolder)
        Me.grpTo.Controls.Add(Me.btnBrowseTargetFolder)
        Me.grpTo.Controls.Add(Me.lblTargetName)
        resources.ApplyResources(Me.grpTo, "grpTo")
        Me.grpTo.Name = "grpTo"
        Me.grpTo.TabStop = False
        '
        'txtTargetFilename
        '
        resources.ApplyResources(Me.txtTargetFilename, "txtTargetFilename")
        Me.txtTargetFilename.Name = "txtTargetFilename"
        '
        'lblTargetName
        '
        resources.ApplyResources(Me.lblTargetName, "lblTargetName")
        Me.lblTargetName.Name = "lblTargetName"
        '
        'txtAbout
        '
        Me.txtAbout.BackColor = System.Drawing.SystemColors.Menu
        Me.txtAbout.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtAbout, "txtAbout")
        Me.txtAbout.Name = "txtAbout"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgBrowseForEPUB
        '
        resources.ApplyResources(Me.dlgBrowseForEPUB, "dlgBrowseForEPUB")
        '
        'btnAbout
        '
        Me.btnAbout.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnAbout, "btnAbout")
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'frmEPUBToWord
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtAbout)
        Me.Controls.Add(Me.grpTo)
        Me.Controls.Add(Me.grpFrom)
        Me.MaximizeBox = False
        Me.Name = "frmEPUBToWord"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.grpFrom.ResumeLayout(False)
        Me.grpFrom.PerformLayout()
        Me.grpTo.ResumeLayout(False)
        Me.grpTo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblSource As Label
    Friend WithEvents txtSourceFilename As TextBox
    Friend WithEvents lblTargetFolder As Label
    Friend WithEvents txtTargetFolder As TextBox
    Friend WithEvents btnBrowseSource As Button
    Friend WithEvents btnBrowseTargetFolder As Button
    Friend WithEvents grpFrom As GroupBox
    Friend WithEvents grpTo As GroupBox
    Friend WithEvents txtTargetFilename As TextBox
    Friend WithEvents lblTargetName As Label
    Friend WithEvents txtAbout As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents dlgBrowseFolder As FolderBrowserDialog
    Friend WithEvents dlgBrowseForEPUB As OpenFileDialog
    Friend WithEvents txtSourceFolder As TextBox
    Friend WithEvents lblSourceFolder As Label
    Friend WithEvents btnAbout As Button
End Class
