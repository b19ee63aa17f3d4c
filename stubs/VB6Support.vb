' Stand-in for the VB6 compatibility runtime: only the call CycleOrganizer makes.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ' Text of item index of a ComboBox or ListBox, as the list shows it.
        Public Function GetItemString(ByVal control As ListControl, ByVal index As Integer) As String
            Dim combo As ComboBox = TryCast(control, ComboBox)
            If combo IsNot Nothing Then Return combo.GetItemText(combo.Items(index))
            Dim list As ListBox = CType(control, ListBox)
            Return list.GetItemText(list.Items(index))
        End Function

    End Module

End Namespace
