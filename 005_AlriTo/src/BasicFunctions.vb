Option Strict OFf
Option Explicit On

'*************************************************************************************
Module BasicFunctions

    ''' <summary>
    ''' With untyped (Object) parameters the &lt; comparison is late-bound at run time; when X
    ''' equals Y, Y is returned.
    ''' </summary>
    Public Function min(ByVal X, ByVal Y) ' Both variants are of type Variant at this point
        If X < Y Then min = X Else min = Y
    End Function

    ''' <summary>
    ''' When X equals Y, X is returned, so min and max hand back opposite arguments on a tie.
    ''' </summary>
    Public Function max(ByVal X, ByVal Y) ' Both variants are of type Variant at this point
        If X < Y then max = Y Else max = X
    End Function

    ''' <summary>
    ''' Because obj is ByRef, the caller's own variable is set to Nothing, not just a local copy.
    ''' </summary>
    Public Sub Unregister_Object(ByRef obj As Object)
        If Not obj Is Nothing Then
            obj = Nothing
        End If
    End Sub

    Public Function TypeComp(ByRef a As Object, ByRef b As Object) As Boolean
        ' TypeName gives the run-time class name ("Nothing" for Nothing), so two Nothing
        ' references match, and StrComp's default binary mode makes the match case-sensitive.
        Return StrComp(TypeName(a), TypeName(b)) = 0
    End Function

    Public Function BooleanToString(ByRef flag As Boolean) As String
        On Error GoTo evb15884565418
        If flag Then BooleanToString = "True" Else BooleanToString = "False"
        Exit Function
evb15884565418:
        BooleanToString = ""
    End Function

    Public Function StringToBoolean(ByRef text As String) As Boolean
        On Error GoTo evb15884565419
        ' Text that CBool cannot convert, such as "yes", goes to the handler and yields False;
        ' numeric text works too, "1" giving True and "0" giving False.
        StringToBoolean = CBool(text)
        Exit Function
evb15884565419:
        StringToBoolean = False
    End Function

End Module
