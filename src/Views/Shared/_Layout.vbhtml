<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>SOLRIREX Party Food</title>
</head>
<body>
    <nav>
        @Html.ActionLink("Home", "homepage", "Home") |
        @Html.ActionLink("Party Trays", "foodtraymenu", "Home") |
        @Html.ActionLink("Party Packages", "foodpacksmenu", "Home") |
        @Html.ActionLink("Catering", "cateringmenu", "Home") |
        @Html.ActionLink("Terms and Conditions", "termsandconditions", "Home") |
        @Html.ActionLink("FAQ", "frequentlyaskedquestion", "Home")
    </nav>
    <p class="message">@TempData("InfoMessage")</p>
    @RenderBody()
</body>
</html>
