Imports System.Runtime.CompilerServices

Module ToolStripExtensions

    ''' <summary>
    ''' Return all tool strip items, walking down any drop-down items.
    ''' </summary>
    ''' <param name="toolStrip">Tool strip to walk.</param>
    ''' <returns>All items on tool strip or menu.</returns>
    <Extension>
    Public Function AllItems(toolStrip As ToolStrip) As IEnumerable(Of ToolStripItem)
        ' Items are read only when the result is enumerated, not when AllItems is called.
        Return toolStrip.Items.Flatten()
    End Function

    ''' <summary>
    ''' Walks down drop-down items and return all items on tool strip or menu.
    ''' </summary>
    ''' <param name="items">Tool strip items collection to flatten or walk down.</param>
    ''' <returns>All items on tool strip or menu.</returns>
    <Extension>
    Public Iterator Function Flatten(items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)

        For Each item As ToolStripItem In items
            If TypeOf item Is ToolStripDropDownItem Then
                ' Recursion goes one level deeper per nested submenu.
                For Each subItem In Flatten(DirectCast(item, ToolStripDropDownItem).DropDownItems)
                    Yield subItem
                Next
            End If

            ' Each drop-down is yielded after all of its nested items, so children always come
            ' before their parent.
            Yield item
        Next

    End Function

End Module
