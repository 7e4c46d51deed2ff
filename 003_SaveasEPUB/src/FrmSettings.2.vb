Imports log4net
Imports System.CodeDom
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Without a Handles clause, this runs only if AddHandler attaches it to the form's Load event.
    ''' </summary>
    Private Sub FrmSettings_Load(sender As Object, e As EventArgs)
        LoadInitialSettings(False)
    End Sub
    '   /!\ This .vb class is split into multiple parts /!\
End Class
