''' <summary>
''' An order as the onPrintOrder subscription sends it.
''' </summary>
Public Class Order
    Public Property Id As String
    Public Property Number As String
    Public Property CreatedAt As DateTime
    Public Property BranchName As String
    Public Property ChannelId As String
    Public Property Type As String
    Public Property DeliveryDate As String
    Public Property TableName As String
    Public Property Waiter As String
    Public Property PrintType As String
    Public Property Items As New List(Of OrderItem)

    ''' <summary>
    ''' The same order with just these items.
    ''' </summary>
    Public Function WithItems(items As List(Of OrderItem)) As Order
        Dim copy As Order = CType(MemberwiseClone(), Order)
        copy.Items = items
        Return copy
    End Function
End Class

Public Class OrderItem
    Public Property Name As String
    Public Property Code As String
    Public Property Quantity As Integer
    Public Property Price As Decimal
    Public Property Kitchen As String
    Public Property Categories As New List(Of String)
    Public Property Options As New List(Of String)
    Public Property Comment As String
End Class

''' <summary>
''' The subscription's data object: {"onPrintOrder": {the order}}.
''' </summary>
Public Class OnPrintOrder
    Public Property OnPrintOrder As Order
End Class
