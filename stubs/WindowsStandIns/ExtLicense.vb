' Stand-in for the licence component M2FExt.ExtLicense (a COM class created by CLSID), which can't
' be had here. Only its interface is given, with the members that M2FRoutines.M2FLicense calls;
' no class implements it, so creating it fails and the licence always refuses.
Namespace M2FExt
    Public Interface ExtLicense
        Function GetMailToFileLicense(ByRef IName As String, ByVal RCode As String) As Integer
        Function SetMailToFileLicense(ByRef IName As String, ByRef ICode As String) As String
        ReadOnly Property ExpiryYear As Short
        ReadOnly Property ExpiryDate As Date
        ReadOnly Property HasExpired As Boolean
        ReadOnly Property HasEndDate As Boolean
        ReadOnly Property IsSharepoint As Boolean
        Function License2Text(ByRef iMailToFileLicense As Integer) As String
    End Interface
End Namespace
