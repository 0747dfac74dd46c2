' Bundles a drive's name and DriveType with a UNC path that starts out empty.
Imports System.IO

Class MyDriveInfo
    Friend DrvName As String
    Friend DrvType As DriveType
    Friend DrvUNCPath As String

    Sub New(MyDriveName As String, MyDriveType As DriveType)
        DrvName = MyDriveName
        DrvType = MyDriveType
        ' Set to empty rather than left as Nothing when constructed.
        DrvUNCPath = String.Empty
    End Sub

End Class
