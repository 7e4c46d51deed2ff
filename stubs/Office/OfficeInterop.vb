' Plain stand-ins for the Microsoft Office interop types SaveasEPUB names (Word's Application and
' Office's MsoDocProperties); the interop assemblies are not served. No Word runs here: the
' program's own lookup of a running Word fails and it goes on without it. Compiled into SaveasEPUB
' by its project file.
Namespace Global.Microsoft.Office.Interop.Word

    Public Interface Application
        ReadOnly Property Documents As IEnumerable
    End Interface

End Namespace

Namespace Global.Microsoft.Office.Core

    Public Enum MsoDocProperties
        msoPropertyTypeString = 4
    End Enum

End Namespace
