@ModelType List(Of trayoder)
<h1>Your Cart</h1>
<table>
    <tr><th>Item</th><th>Quantity</th><th>Price</th><th>Subtotal</th><th></th></tr>
    @For Each item As trayoder In Model
        @<tr><td>@item.Food</td><td>@item.Quantity</td><td>@item.Price</td><td>@item.Subtotal</td><td>@Html.ActionLink("Remove", "removeitem", New With {.id = item.ID})</td></tr>
    Next
</table>
<p>Total: @ViewBag.TotalSum</p>
<p>@Html.ActionLink("Check out", "checkoutinfo") | @Html.ActionLink("Cancel order", "cancelorder")</p>
