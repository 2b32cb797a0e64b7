<h1>Log In</h1>
@Using Html.BeginForm()
    @Html.AntiForgeryToken()
    @<p>
        User name: <input name="fullname" /><br />
        Password: <input type="password" name="email" /><br />
        <input type="hidden" name="message" />
        <input type="submit" value="Log in" />
    </p>
End Using
