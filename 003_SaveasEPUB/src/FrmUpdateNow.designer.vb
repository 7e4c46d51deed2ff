<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUpdateNow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUpdateNow))
        Me.txtUpdateMessage = New System.Windows.Forms.TextBox()
        Me.btnUpdateNow = New System.Windows.Forms.Button()
        Me.btnSkip = New System.Windows.Forms.Button()
        Me.btnLater = New System.Windows.Forms.Button()
        Me.btnPreviewReleaseNotes = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtUpdateMessage
        '
        resources.ApplyResources(Me.txtUpdateMessage, "txtUpdateMessage")
        Me.txtUpdateMessage.Name = "txtUpdateMessage"
        Me.txtUpdateMessage.ReadOnly = True
        '
        'btnUpdateNow
        '
        resources.ApplyResources(Me.btnUpdateNow, "btnUpdateNow")
        Me.btnUpdateNow.Name = "btnUpdateNow"
        Me.btnUpdateNow.UseVisualStyleBackColor = True
        '
        'btnSkip
        '
        resources.ApplyResources(Me.btnSkip, "btnSkip")
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.UseVisualStyleBackColor = True
        '
        'btnLater
        '
        Me.btnLater.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnLater, "btnLater")
        Me.btnLater.Name = "btnLater"
        Me.btnLater.UseVisualStyleBackColor = True
        '
        'btnPreviewReleaseNotes
        '
        resources.ApplyResources(Me.btnPreviewReleaseNotes, "btnPreviewReleaseNotes")
        Me.btnPreviewReleaseNotes.Name = "btnPreviewReleaseNotes"
        Me.btnPreviewReleaseNotes.UseVisualStyleBackColor = True
        '
        'FrmUpdateNow
        '
        Me.AcceptButton = Me.btnUpdateNow
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnLater
        Me.Controls.Add(Me.btnPreviewReleaseNotes)
        Me.Controls.Add(Me.btnLater)
        Me.Controls.Add(Me.btnSkip)
        Me.Controls.Add(Me.btnUpdateNow)
        Me.Controls.Add(Me.txtUpdateMessage)
        Me.Name = "FrmUpdateNow"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtUpdateMessage As TextBox
    Friend WithEvents btnUpdateNow As Button
    Friend WithEvents btnSkip As Button
    Friend WithEvents btnLater As Button
    Friend WithEvents btnPreviewReleaseNotes As Button
End Class
