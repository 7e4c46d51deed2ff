<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartScreen))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtWelcome = New System.Windows.Forms.TextBox()
        Me.chkNoStartMessage = New System.Windows.Forms.CheckBox()
        Me.txtStartMessage = New System.Windows.Forms.TextBox()
        Me.picStartImage = New System.Windows.Forms.PictureBox()
        Me.picDAISYlogo = New System.Windows.Forms.PictureBox()
        Me.txtWordToEPUB = New System.Windows.Forms.TextBox()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.txtUpdated = New System.Windows.Forms.TextBox()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        CType(Me.picStartImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDAISYlogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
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
        'txtWelcome
        '
        Me.txtWelcome.BackColor = System.Drawing.SystemColors.Window
        Me.txtWelcome.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtWelcome, "txtWelcome")
        Me.txtWelcome.Name = "txtWelcome"
        Me.txtWelcome.ReadOnly = True
        '
        'chkNoStartMessage
        '
        resources.ApplyResources(Me.chkNoStartMessage, "chkNoStartMessage")
        Me.chkNoStartMessage.BackColor = System.Drawing.Color.Transparent
        Me.chkNoStartMessage.Name = "chkNoStartMessage"
        Me.chkNoStartMessage.UseVisualStyleBackColor = False
        '
        'txtStartMessage
        '
        Me.txtStartMessage.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtStartMessage, "txtStartMessage")
        Me.txtStartMessage.Name = "txtStartMessage"
        Me.txtStartMessage.ReadOnly = True
        '
        'picStartImage
        '
        Me.picStartImage.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.picStartImage, "picStartImage")
        Me.picStartImage.Name = "picStartImage"
        Me.picStartImage.TabStop = False
        '
        'picDAISYlogo
        '
        resources.ApplyResources(Me.picDAISYlogo, "picDAISYlogo")
        Me.picDAISYlogo.BackColor = System.Drawing.Color.Transparent
        Me.picDAISYlogo.Name = "picDAISYlogo"
        Me.picDAISYlogo.TabStop = False
        '
        'txtWordToEPUB
        '
        Me.txtWordToEPUB.BackColor = System.Drawing.SystemColors.Window
        Me.txtWordToEPUB.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtWordToEPUB, "txtWordToEPUB")
        Me.txtWordToEPUB.Name = "txtWordToEPUB"
        Me.txtWordToEPUB.ReadOnly = True
        '
        'txtVersion
        '
        Me.txtVersion.BackColor = System.Drawing.SystemColors.Window
        Me.txtVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtVersion, "txtVersion")
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.ReadOnly = True
        '
        'txtUpdated
        '
        Me.txtUpdated.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdated.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtUpdated, "txtUpdated")
        Me.txtUpdated.Name = "txtUpdated"
        Me.txtUpdated.ReadOnly = True
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.BackgroundImage = My.Resources.Resources.help
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'StartScreen
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.chkNoStartMessage)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.txtWordToEPUB)
        Me.Controls.Add(Me.picStartImage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtWelcome)
        Me.Controls.Add(Me.txtUpdated)
        Me.Controls.Add(Me.picDAISYlogo)
        Me.Controls.Add(Me.txtStartMessage)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.Name = "StartScreen"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.picStartImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDAISYlogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtWelcome As TextBox
    Friend WithEvents chkNoStartMessage As CheckBox
    Friend WithEvents txtStartMessage As TextBox
    Friend WithEvents picStartImage As PictureBox
    Friend WithEvents picDAISYlogo As PictureBox
    Friend WithEvents txtWordToEPUB As TextBox
    Friend WithEvents txtVersion As TextBox
    Friend WithEvents txtUpdated As TextBox
    Friend WithEvents btnSettings As Button
    Friend WithEvents btnHelp As Button
End Class
