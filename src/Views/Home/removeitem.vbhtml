@ModelType trayoder
<h1>Remove @Model.Food?</h1>
<p>Quantity: @Model.Quantity, subtotal: @Model.Subtotal</p>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<input type="submit" value="Remove" />
End Using
