Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace ClsWebInventory
    Public Class Staffs
        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            ' A missing staff gives False and "Staff not found", and staffData is left as the
            ' caller passed it. CStr on a NULL name would throw.
            Dim dt As DataTable = objDB.List("SELECT StaffFirstName, StaffLastName FROM staffs WHERE StaffID = @p0", objCnn, staffID)
            If dt.Rows.Count = 0 Then
                resultText = "Staff not found"
                Return False
            End If
            staffData = New Staff_Data With {.StaffFirstName = CStr(dt.Rows(0)(0)), .StaffLastName = CStr(dt.Rows(0)(1))}
            Return True
        End Function
    End Class

    Public Class UtilityFunction
        ''' <summary>Fills the number formats from the property table.</summary>
        Public Sub FormatParam(ByRef formatObject As FormatClass, ByVal langID As Integer, ByVal objCnn As MySqlConnection)
            ' FormatParam creates its own CDBUtil instead of taking one. langID is not used. Only
            ' the first row of property is read, and an empty table keeps the default format.
            Dim dt As DataTable = New CDBUtil().List("SELECT MaterialQtyFormat FROM property", objCnn)
            If dt.Rows.Count > 0 Then formatObject.MaterialQtyFormat = CStr(dt.Rows(0)(0))
        End Sub
    End Class
End Namespace
