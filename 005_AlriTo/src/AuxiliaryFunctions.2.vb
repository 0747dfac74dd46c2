Partial Module AuxiliaryFunctions
    ''' <summary>
    ''' A setting that may be stored encrypted (x0815's form): its decrypted value, or the value
    ''' itself when it doesn't decrypt.
    ''' </summary>
    Friend Function Test_AND_Get_CRYPT_VALUE(ByVal Value As String) As String
        If Value = "" Then Return ""
        Dim plain As String = x0815(Value)
        Return If(plain = "", Value, plain)
    End Function
End Module
