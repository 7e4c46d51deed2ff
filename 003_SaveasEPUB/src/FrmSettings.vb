' Declares the settings form's controls, arranged by name into a group of text-marker boxes with
' their labels and a group of image options, plus four private fields for form state; the shown
' code holds no logic.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents grpTextMarkers As GroupBox
    Friend WithEvents txtLandmarkMarker As TextBox
    Friend WithEvents lblLandmark As Label
    Friend WithEvents txtHrMarker As TextBox
    Friend WithEvents lblHrMarker As Label
    Friend WithEvents txtDetailsStart As TextBox
    Friend WithEvents lblDetailsStart As Label
    Friend WithEvents txtAsideEnd As TextBox
    Friend WithEvents lblAsideEnd As Label
    Friend WithEvents txtAsideStart As TextBox
    Friend WithEvents lblAsideStart As Label
    Friend WithEvents txtDetailsEnd As TextBox
    Friend WithEvents lblDetailsEnd As Label
    Friend WithEvents grpImages As GroupBox
    Friend WithEvents radJPG As RadioButton
    Friend WithEvents radWebP As RadioButton
    Friend WithEvents chkOriginalImageDimensions As CheckBox

    ''' <summary>
    ''' These are plain fields, not controls, so they raise no events and need no WithEvents.
    ''' </summary>
    Private InitialUILanguage As String
    Private EasterEggCount As Integer
    Private CoverThumbWidth As Integer
    Private CoverThumbHeight As Integer

End Class
