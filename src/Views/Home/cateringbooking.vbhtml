<h1>Book Catering</h1>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<p>
        Full name: <input name="fullname" required /><br />
        Address: <input name="address" required /><br />
        Mobile: <input name="mobile" required /><br />
        Email: <input type="email" name="emailaddress" /><br />
        Event date: <input type="date" name="eventdate" required /><br />
        Time: <input type="time" name="time" required /><br />
        Guests: @Html.DropDownList("numguest")<br />
        Package: <select name="package"><option>SIGNATURE</option><option>PREMIUM</option><option>ELITE</option></select><br />
        Notes: <textarea name="notes"></textarea><br />
        <input type="submit" value="Book" />
    </p>
End Using
