@ModelType List(Of customerinformation)
<h1>Open Food Orders</h1>
<table>
    <tr><th>Order number</th><th>Name</th><th>Address</th><th>Mobile</th><th>Email</th><th>Total</th><th>Ordered</th><th>Delivery</th><th>Status</th><th></th></tr>
    @For Each item As customerinformation In Model
        @<tr><td>@item.ordernumber</td><td>@item.Fullname</td><td>@item.Address</td><td>@item.Mobile</td><td>@item.email</td><td>@item.Total</td><td>@item.orderdate</td><td>@item.deliverydate @item.deliverytime</td><td>@item.orderstatus</td>
            <td>@Html.ActionLink("Items", "foodorderlist", New With {.id = item.ordernumber}) | @Html.ActionLink("Process", "processorder", New With {.id = item.ordernumber})</td></tr>
    Next
</table>
