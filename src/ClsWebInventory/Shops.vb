Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace ClsWebInventory
    Public Class Shops
        ''' <summary>The inventories of the staff role.</summary>
        Public Shared Sub InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByRef lstInventory As List(Of Shop_Data), ByRef errorMessage As String)
            ' The rows are appended to the list the caller passes in, so that list must already
            ' exist. errorMessage is never set here. Only inventories linked to the role through
            ' staffroleinventory are returned.
            lstInventory.AddRange(Inventories(objDB, objCnn, "JOIN staffroleinventory s ON s.InventoryID = p.ProductLevelID WHERE s.StaffRoleID = @p0", staffRoleID))
        End Sub

        Public Shared Function GetInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryID As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            ' Only the productlevel rows whose id equals inventoryID are returned. staffRoleID
            ' plays no part in the query.
            Return Inventories(objDB, objCnn, "WHERE p.ProductLevelID = @p0", inventoryID)
        End Function

        Public Shared Function GetToInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromInventoryID As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            ' Every inventory except the source is returned, so the destination list offered for a
            ' move from fromInventoryID never contains fromInventoryID itself.
            Return Inventories(objDB, objCnn, "WHERE p.ProductLevelID <> @p0", fromInventoryID)
        End Function

        Private Shared Function Inventories(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal condition As String, ByVal id As Integer) As List(Of Shop_Data)
            Dim result As New List(Of Shop_Data)
            For Each row As DataRow In objDB.List("SELECT p.ProductLevelID, p.ProductLevelName FROM productlevel p " & condition & " ORDER BY p.ProductLevelID", objCnn, id).Rows
                ' CStr throws if a ProductLevelName is NULL. Each row therefore needs a name for
                ' the list to load.
                result.Add(New Shop_Data With {.ProductLevelID = CInt(row(0)), .ProductLevelName = CStr(row(1))})
            Next
            Return result
        End Function

        Public Shared Function GetPropertyValue(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection) As PropertyValue_Data
            ' No query runs here; the result is a new, empty PropertyValue_Data.
            Return New PropertyValue_Data
        End Function

        ''' <summary>The items of the date lists, each starting with "--" (value -1); Thai years are Buddhist, values stay Christian.</summary>
        Public Class DropDownListDate
            Public Shared Function Year(ByVal langID As Integer, ByVal startYearInCombo As Integer, ByVal endYearInCombo As Integer) As List(Of DropDownListDate_Data)
                Dim result As List(Of DropDownListDate_Data) = Empty()
                ' The range is relative to the current year. For example, with start 2 and end 1
                ' in year Y, the values are Y-2 through Y+1, giving four items after "--". For
                ' langID 2, the year Y is shown as Y+543.
                For y = Now.Year - startYearInCombo To Now.Year + endYearInCombo
                    result.Add(New DropDownListDate_Data With {.Value = y, .Text = CStr(If(langID = 2, y + 543, y))})
                Next
                Return result
            End Function

            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim names As String() = If(langID = 2, {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"},
                                           New Globalization.CultureInfo("en-US").DateTimeFormat.MonthNames)
                Dim result As List(Of DropDownListDate_Data) = Empty()
                For m = 1 To 12
                    result.Add(New DropDownListDate_Data With {.Value = m, .Text = names(m - 1)})
                Next
                Return result
            End Function

            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                Dim result As List(Of DropDownListDate_Data) = Empty()
                ' Days 1 to 31 are always offered, whatever month is chosen. Matching the day to
                ' the month is left to whoever reads the pick.
                For d = 1 To 31
                    result.Add(New DropDownListDate_Data With {.Value = d, .Text = CStr(d)})
                Next
                Return result
            End Function

            Private Shared Function Empty() As List(Of DropDownListDate_Data)
                ' A new list is built on each call. Year, Month and Day can therefore append to
                ' their own copy without the "--" item being shared between them.
                Return New List(Of DropDownListDate_Data) From {New DropDownListDate_Data With {.Value = -1, .Text = "--"}}
            End Function
        End Class
    End Class
End Namespace
