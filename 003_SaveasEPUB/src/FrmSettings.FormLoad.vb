Imports log4net
Imports System.CodeDom
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the saved settings each time the dialog opens.
    ''' </summary>
    Private Sub FrmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadInitialSettings(False)
    End Sub
End Class
