' Checks whether the MathType SDK can be reached and answer a query, and names the kind of
' equation data on the clipboard. The working check connects to the API, issues one query, then
' disconnects, so the connect must succeed before any query is made. Results of the check go to
' the main form's logger. Connection failures and exceptions in the check functions come back as
' False rather than propagating.
Imports MTSDKDN

Module MathTypeStuff
    Function MathTypeIsWorkingOK() As Boolean
        Try
            ' Find out if MathType is licensed and working. Devise a test command that can be issued.
            ' MTGetTranslatorsInfoMgn can be called with group 1 even with MathType unregistered
            Dim numInfos As Integer
            If InitMTSDK() Then
                ' Runs only after a successful connect, and the connection is released straight
                ' after the query.
                numInfos = MathTypeSDK.Instance.MTGetTranslatorsInfoMgn(1)
                DeInitMTSDK()
                FrmWordToEPUB.logger.Debug("MathTypeSDK MTGetTranslatorsInfoMgn(1) returned " & numInfos)
            Else
                ' Could not initiate the API and so we return a false result
                numInfos = -1
            End If
            ' Only a positive count means working; zero translators, or the -1 set by a failed
            ' connect, both give False.
            If numInfos > 0 Then
                FrmWordToEPUB.logger.Debug("MathTypeIsWorkingOK is TRUE")
                Return True
            Else
                FrmWordToEPUB.logger.Debug("MathTypeIsWorkingOK is FALSE")
                Return False
            End If
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when checking MathType functionality: " & ex.Message)
            FrmWordToEPUB.logger.Debug("MathTypeIsWorkingOK is FALSE")
            Return False
        End Try
    End Function

    Function InitMTSDK() As Boolean
        Try
            ' A zero result means the connection succeeded; any other value, or an exception,
            ' gives False.
            Dim result As Integer = MathTypeSDK.Instance.MTAPIConnectMgn(1, 30)
            FrmWordToEPUB.logger.Debug("MathTypeSDK initialised, MTAPIConnectMgn returned " & result)
            If result = 0 Then Return True Else Return False
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown: " & ex.Message)
            Return False
        End Try
    End Function

    Function DeInitMTSDK() As Boolean
        Try
            ' An exception from the disconnect is logged and returned as False instead of
            ' propagating.
            MathTypeSDK.Instance.MTAPIDisconnectMgn()
            Return True
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown: " & ex.Message)
            Return False
        End Try
    End Function

    Function CheckClipboard() As String
        Dim Result As Integer = 0 ' the returned value from MathTypeSDK
        ' No connect, disconnect or exception handling wraps this call, so an SDK exception
        ' reaches the caller.
        Result = MathTypeSDK.Instance.MTEquationOnClipboardMgn() ' Hit MathType!
        ' For example, a returned 8 gives "mtOLE2_EQUATION" and -7 gives "mtNOT_EQUATION".
        Select Case Result
            Case -9
                Return "mtMEMORY"

            Case 8
                Return "mtOLE2_EQUATION"

            Case -9999
                Return "mtERROR"

            Case -7
                Return "mtNOT_EQUATION"

            Case 2
                Return "mtWMF_EQUATION"

            Case 1
                Return "mtOLE_EQUATION"

            Case 4
                Return "mtMAC_PICT_EQUATION"

            Case Else
        End Select
    End Function

    Function ConvertClipboard() As Boolean

    End Function

End Module
