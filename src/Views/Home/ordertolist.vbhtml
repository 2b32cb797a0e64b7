@ModelType partytrays
<h1>@Model.foodname</h1>
<p>Price: @Model.foodprice</p>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<p>
        Quantity: <input type="number" name="foodqty" value="1" min="1" />
        <input type="submit" value="Add to cart" />
    </p>
End Using
