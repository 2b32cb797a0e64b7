<h1>Log In</h1>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<p>
        User name: <input name="username" /><br />
        Password: <input type="password" name="password" /><br />
        <input type="submit" value="Log in" />
    </p>
End Using
