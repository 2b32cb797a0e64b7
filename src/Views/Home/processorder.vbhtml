@ModelType customerinformation
<h1>Process Order @Model.ordernumber</h1>
<p>@Model.Fullname, @Model.Address, @Model.Mobile, @Model.email</p>
<p>Total: @Model.Total, ordered @Model.orderdate, deliver @Model.deliverydate @Model.deliverytime</p>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<p>
        Status: <input name="orderstatus" value="@Model.orderstatus" />
        <input type="submit" value="Save" />
    </p>
End Using
