@ModelType List(Of partytrays)
<h1>Party Trays</h1>
<table>
    <tr><th>Category</th><th>Food</th><th>Price</th><th></th></tr>
    @For Each item As partytrays In Model
        @<tr><td>@item.foodcat</td><td>@item.foodname</td><td>@item.foodprice</td><td>@Html.ActionLink("Order", "ordertolist", New With {.id = item.ID})</td></tr>
    Next
</table>
