<h1>Terms and Conditions</h1>
<ul>
    <li>Orders are confirmed once we have contacted you at the mobile number you gave.</li>
    <li>Payment is made on delivery.</li>
    <li>Cancellations are accepted until the day before delivery or the event.</li>
</ul>
