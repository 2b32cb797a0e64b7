@ModelType partypackage
<h1>@Model.packname</h1>
<p>@Model.packdescription</p>
<p>Price: @Model.packprice</p>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<p>
        Quantity: <input type="number" name="foodqty" value="1" min="1" />
        <input type="submit" value="Add to cart" />
    </p>
End Using
