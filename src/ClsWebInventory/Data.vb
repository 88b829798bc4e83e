Namespace ClsWebInventory
    Public Class ListItem_Data
        Public Value As Integer
        Public Text As String
    End Class

    Public Class DropDownListDate_Data
        Public Value As Integer
        Public Text As String
    End Class

    Public Class Shop_Data
        Public ProductLevelID As Integer
        Public ProductLevelName As String
    End Class

    Public Class Staff_Data
        Public StaffFirstName As String
        Public StaffLastName As String
    End Class

    Public Class PropertyValue_Data
    End Class

    Public Class FormatClass
        ''' <summary>
        ''' The default "###0.00" gives two decimals and no thousands separator, so 1234.5 shows as
        ''' "1234.50". FormatParam replaces it with the property table's value when that table has a
        ''' row.
        ''' </summary>
        Public MaterialQtyFormat As String = "###0.00"
    End Class
End Namespace
