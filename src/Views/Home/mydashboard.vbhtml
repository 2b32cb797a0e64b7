<h1>Dashboard</h1>
<p>@Html.ActionLink("Food orders", "foodorderdetails") | @Html.ActionLink("Catering bookings", "cateringbookinglist")</p>
