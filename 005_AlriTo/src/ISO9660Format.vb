Option Strict Off
Option Explicit On

''' <summary>
''' File name length limits for ISO9660 (up to 32 characters) and Joliet (up to 64 characters) file systems.
''' </summary>
Module IsoJoliet
    Public Const ISO9660Length As Integer = 32
    Public Const JolietLength As Integer = 64

    ''' <summary>
    ''' NotUseJoliet is 0, so an unassigned ISO9660Format value means NotUseJoliet.
    ''' </summary>
    Public Enum ISO9660Format
        NotUseJoliet = 0
        ISO9660 = 1
        Joliet = 2
    End Enum
End Module
