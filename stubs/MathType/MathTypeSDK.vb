' Plain stand-in for MathType's SDK (MTSDKDN), which only a MathType installation provides: MathType
' is never found here, so every call reports that no connection could be made and SaveasEPUB takes
' its own MathType-absent path. Compiled into SaveasEPUB by its project file.
Namespace Global.MTSDKDN

    Public NotInheritable Class MathTypeSDK

        ' The SDK answers a call it cannot make with a negative code; 0 means success.
        Private Const NotConnected As Integer = -1
        Private Const mtERROR As Integer = -9999

        Public Shared ReadOnly Property Instance As New MathTypeSDK

        Private Sub New()
        End Sub

        Public Function MTAPIConnectMgn(options As Integer, timeout As Integer) As Integer
            Return NotConnected
        End Function

        Public Function MTAPIDisconnectMgn() As Integer
            Return NotConnected
        End Function

        Public Function MTGetTranslatorsInfoMgn(infoGroup As Integer) As Integer
            Return NotConnected
        End Function

        Public Function MTEquationOnClipboardMgn() As Integer
            Return mtERROR
        End Function
    End Class

End Namespace
