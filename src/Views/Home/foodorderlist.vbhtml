@ModelType List(Of trayoder)
<h1>Order Items</h1>
<table>
    <tr><th>Item</th><th>Quantity</th><th>Price</th><th>Subtotal</th><th>Status</th><th>Date</th></tr>
    @For Each item As trayoder In Model
        @<tr><td>@item.Food</td><td>@item.Quantity</td><td>@item.Price</td><td>@item.Subtotal</td><td>@item.orderstatus</td><td>@item.orderdate</td></tr>
    Next
</table>
<p>@Html.ActionLink("Back to orders", "foodorderdetails")</p>
