@ModelType cateringpackage
<h1>Catering Booking @Model.ordernumber</h1>
<table>
    <tr><th>Name</th><td>@Model.fullname</td></tr>
    <tr><th>Address</th><td>@Model.address</td></tr>
    <tr><th>Mobile</th><td>@Model.mobile</td></tr>
    <tr><th>Email</th><td>@Model.emailaddress</td></tr>
    <tr><th>Booked on</th><td>@Model.orderdate</td></tr>
    <tr><th>Event</th><td>@Model.eventdate @Model.time</td></tr>
    <tr><th>Guests</th><td>@Model.numguest</td></tr>
    <tr><th>Package</th><td>@Model.package</td></tr>
    <tr><th>Notes</th><td>@Model.notes</td></tr>
    <tr><th>Status</th><td>@Model.status</td></tr>
    <tr><th>Amount</th><td>@Model.amount</td></tr>
</table>
<p>@Html.ActionLink("Back to bookings", "cateringbookinglist")</p>
