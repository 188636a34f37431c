''' <summary>
''' Logon database keys of users whose logoff did not finish. csManager.Reset saves the list to
''' "SQS-WS-Logoff.xml" in the temp folder, and UserCleanInsuranceFile reads it back at the next
''' logon and deletes each key's server records. Slots are 1-based: Item(0) is never used.
''' </summary>
Public Class csLogoffInsuranceList
    Public Item() As csLogoffInsuranceItem = {New csLogoffInsuranceItem}

    Public Sub Add(ByVal DatabaseKey As String)
        ReDim Preserve Me.Item(Me.Item.Length)
        Me.Item(Me.Item.Length - 1) = New csLogoffInsuranceItem
        Me.Item(Me.Item.Length - 1).DatabaseKey = DatabaseKey
    End Sub
End Class

Public Class csLogoffInsuranceItem
    Public DatabaseKey As String = ""                        'Keys joined by "|"
End Class
