Option Explicit On

Imports OpenNETCF.IO.Serial

''' <summary>
''' Fills the serial settings' combo boxes and reads the choice back. Each FillAndSetIndexByValue
''' lists every allowed value and selects the given one; Value gives an item back in the type
''' that GALBERA_Options holds.
''' </summary>
Public Class RS232Help

    ''' <summary>
    ''' Clear empties the list and leaves nothing selected. The item that Equals i_oValue is then
    ''' selected, so the value must have the same boxed type as the items (Integer with Integer,
    ''' enum with enum), or nothing is selected.
    ''' </summary>
    Private Shared Sub Fill(ByVal i_oCombo As ComboBox, ByVal i_oItems As IEnumerable, ByVal i_oValue As Object)
        i_oCombo.Items.Clear()
        For Each oItem As Object In i_oItems
            i_oCombo.Items.Add(oItem)
            ' If several items equal the value, the last one stays selected.
            If oItem.Equals(i_oValue) Then i_oCombo.SelectedIndex = i_oCombo.Items.Count - 1
        Next
    End Sub

    ''' <summary>
    ''' Lists the rates as numbers, e.g. 4800.
    ''' </summary>
    Public Class Buad
        Public Shared Sub FillAndSetIndexByValue(ByVal i_oCombo As ComboBox, ByVal i_eValue As BaudRates)
            Dim oRates As New ArrayList
            ' The items are the enum's numeric values, so the combo shows rates such as 4800
            ' rather than member names. GetValues returns them sorted by value.
            For Each eRate As BaudRates In [Enum].GetValues(GetType(BaudRates))
                oRates.Add(CInt(eRate))
            Next
            ' The selected value is converted with CInt as well, because a boxed BaudRates never
            ' Equals a boxed Integer.
            Fill(i_oCombo, oRates, CInt(i_eValue))
        End Sub
        Public Shared Function Value(ByVal i_oItem As Object) As BaudRates
            ' This reverses the listing: the item 9600 becomes CType(9600, BaudRates), whether or
            ' not the enum names that value.
            Return CType(CInt(i_oItem), BaudRates)
        End Function
    End Class

    Public Class DataBits
        Public Shared Sub FillAndSetIndexByValue(ByVal i_oCombo As ComboBox, ByVal i_nValue As Integer)
            ' The list is fixed at 5 to 8, so any other value leaves no item selected.
            Fill(i_oCombo, New Integer() {5, 6, 7, 8}, i_nValue)
        End Sub
        Public Shared Function Value(ByVal i_oItem As Object) As Integer
            Return CInt(i_oItem)
        End Function
    End Class

    Public Class Parity
        Public Shared Sub FillAndSetIndexByValue(ByVal i_oCombo As ComboBox, ByVal i_eValue As OpenNETCF.IO.Serial.Parity)
            ' The items are boxed enum values, so the combo shows member names such as 'Even', and
            ' Value can cast the selected item straight back.
            Fill(i_oCombo, [Enum].GetValues(GetType(OpenNETCF.IO.Serial.Parity)), i_eValue)
        End Sub
        Public Shared Function Value(ByVal i_oItem As Object) As OpenNETCF.IO.Serial.Parity
            Return CType(i_oItem, OpenNETCF.IO.Serial.Parity)
        End Function
    End Class

    Public Class StopBits
        Public Shared Sub FillAndSetIndexByValue(ByVal i_oCombo As ComboBox, ByVal i_eValue As OpenNETCF.IO.Serial.StopBits)
            Fill(i_oCombo, [Enum].GetValues(GetType(OpenNETCF.IO.Serial.StopBits)), i_eValue)
        End Sub
        Public Shared Function Value(ByVal i_oItem As Object) As OpenNETCF.IO.Serial.StopBits
            Return CType(i_oItem, OpenNETCF.IO.Serial.StopBits)
        End Function
    End Class

End Class
