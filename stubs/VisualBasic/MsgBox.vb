' Stand-in for Visual Basic's MsgBox, which needs Windows Forms and throws here: the DAL's failed
' bulk copies show their message with it. Compiled into the DAL, whose namespace it takes, it
' writes the message to standard error and answers OK.
Friend Module MsgBoxStandIn
    Friend Function MsgBox(ByVal Prompt As Object) As MsgBoxResult
        Console.Error.WriteLine(Prompt)
        Return MsgBoxResult.Ok
    End Function
End Module
