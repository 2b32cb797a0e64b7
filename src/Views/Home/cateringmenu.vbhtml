<h1>Catering</h1>
<h3>SIGNATURE</h3>
<p>Buffet of four main dishes, rice, dessert and drinks.</p>
<h3>PREMIUM</h3>
<p>Buffet of six main dishes, soup, rice, two desserts and drinks, with waiters.</p>
<h3>ELITE</h3>
<p>Buffet of eight main dishes, carving station, soup, rice, dessert bar and drinks, with waiters and table styling.</p>
<p>The price depends on the package and the number of guests. @Html.ActionLink("Book catering", "cateringbooking")</p>
