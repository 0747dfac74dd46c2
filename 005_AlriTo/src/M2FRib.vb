''' <summary>
''' Ribbon-side state that the user-property helpers read: lstOSC holds the hashed EntryIDs of
''' the stores whose items keep their archive date (UserPropsModule.DeleteDate skips them).
''' Nothing in the add-in adds a store to it, so it stays empty.
''' </summary>
Namespace Global.M2FRib
    Public Module M2FRib
        Public lstOSC As New List(Of String)
    End Module
End Namespace
