@ModelType List(Of partypackage)
<h1>Party Packages</h1>
<table>
    <tr><th>Package</th><th>Inclusions</th><th>Price</th><th></th></tr>
    @For Each item As partypackage In Model
        @<tr><td>@item.packname</td><td>@item.packdescription</td><td>@item.packprice</td><td>@Html.ActionLink("Order", "orderlist", New With {.id = item.ID})</td></tr>
    Next
</table>
