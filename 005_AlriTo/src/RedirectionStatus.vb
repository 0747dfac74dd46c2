' Three-valued result: no redirect needed, redirect required, or redirect impossible.
Option Strict Off
Option Explicit On
Option Compare Binary

Public Enum RedirectionStatus
    Ok = 0
    ShouldRedirect = 1
    CanNotRedirect = 2
End Enum
