Namespace POSInventoryPOROModule
    Public Class Document_Data
        Public DocumentID As Integer
        Public DocumentShopID As Integer
        Public DocumentTypeName As String = ""
        Public DocumentNumber As String = ""
        Public DocumentDate As Date
        ''' <summary>
        ''' DueDate stays Nothing when the column is NULL. SaveTransferOrRequestDocumentDataIntoDB
        ''' writes Nothing back as NULL.
        ''' </summary>
        Public DueDate As Date
        ''' <summary>
        ''' -1 marks a document that was never loaded from the database. Stored statuses are 0, 1, 2
        ''' or 99.
        ''' </summary>
        Public DocumentStatus As Integer = -1
        Public DocumentInventoryID As Integer
        Public DocumentNote As String = ""
        Public InsertStaffID As Integer
        Public UpdateStaffID As Integer
        Public ApproveDocStaffID As Integer
        Public CancelStaffID As Integer
        ''' <summary>
        ''' Lines are kept in DocDetailID order, 1..N. AddDocDetailForRODocument derives the next id
        ''' from this list's count.
        ''' </summary>
        Public DocDetailList As New List(Of DocDetail_Data)
    End Class

    Public Class DocDetail_Data
        Public DocDetailID As Integer
        ''' <summary>
        ''' A line whose DocDetailID equals its AdjustLinkGroup heads a group, and
        ''' Material_GetMaterialByCode skips it. Lines added here get 0.
        ''' </summary>
        Public AdjustLinkGroup As Integer
        Public MaterialID As Integer
        Public MaterialCode As String
        Public MaterialName As String
        Public UnitID As Integer
        Public UnitName As String
        Public Amount As Decimal
        Public MaterialNetPrice As Decimal
        Public ExtraText1 As String
        Public ExtraText2 As String
    End Class

    Public Class ListInventory_Data
        Public InventoryID As Integer
        Public InventoryName As String
    End Class

    Public Class ListMaterialDetail_Data
        Public MaterialID As Integer
        Public MaterialName As String
        Public AddAmount As Decimal
        Public AddUnitLargeID As Integer
    End Class

    Public Class MaterialUnitForDocDetail_Data
        Public UnitLargeID As Integer
        Public UnitLargeName As String
        ''' <summary>
        ''' A quantity in this unit converts to the base unit as amount * UnitSmallRatio /
        ''' UnitLargeRatio. For example, 2 with ratios 1 and 12 gives 24.
        ''' </summary>
        Public UnitLargeRatio As Decimal
        Public UnitSmallRatio As Decimal
        Public IsDefault As Boolean
        Public DefaultPrice As Decimal
    End Class

    Public Class MaterialTransferAndCurrentAmount_Data
        Public MaterialID As Integer
        ''' <summary>
        ''' Both amounts are in the material's base unit, so they can be compared directly.
        ''' </summary>
        Public TransferAmount As Decimal
        Public CurrentAmount As Decimal
    End Class
End Namespace
