@ModelType List(Of cateringpackage)
<h1>Open Catering Bookings</h1>
<table>
    <tr><th>Order number</th><th>Name</th><th>Event</th><th>Guests</th><th>Package</th><th>Amount</th><th></th></tr>
    @For Each item As cateringpackage In Model
        @<tr><td>@item.ordernumber</td><td>@item.fullname</td><td>@item.eventdate @item.time</td><td>@item.numguest</td><td>@item.package</td><td>@item.amount</td><td>@Html.ActionLink("Details", "cateringbookingdetails", New With {.id = item.ID})</td></tr>
    Next
</table>
