''' <summary>
''' Passes each log line to a delegate set by SetLogFunction; until one is set, Log drops lines
''' silently.
''' </summary>
Public Module mdlLog
    Public Delegate Sub LogFunctionDelegate(ByVal Line As String)
    Dim callLog As LogFunctionDelegate = Nothing
    Public Sub Log(ByVal Line As String)
        If Not callLog Is Nothing Then
            callLog.Invoke(Line)
        End If
    End Sub
    ''' <summary>
    ''' Passing Nothing switches logging off again, and a later call replaces the earlier delegate.
    ''' </summary>
    Public Sub SetLogFunction(ByVal newLog As LogFunctionDelegate)
        callLog = newLog
    End Sub
End Module
