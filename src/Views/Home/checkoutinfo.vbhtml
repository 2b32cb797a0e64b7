<h1>Check Out</h1>
<p>Order number: @ViewBag.ordernum</p>
<p>Total: @ViewBag.ttlfoodprice</p>
@Using Html.BeginForm()
    @<p>
        <input type="hidden" name="ordernumber" value="@ViewBag.ordernum" />
        Full name: <input name="Fullname" required /><br />
        Address: <input name="Address" required /><br />
        Mobile: <input name="Mobile" required /><br />
        Email: <input type="email" name="email" /><br />
        Delivery date: <input type="date" name="deliverydate" required /><br />
        Delivery time: <input type="time" name="deliverytime" required /><br />
        <input type="submit" value="Submit order" />
    </p>
End Using
