Imports System.Xml
Imports System.Security
Imports System.Web.Mvc
Public Class HomeController
    Inherits System.Web.Mvc.Controller

    ''' <summary>
    ''' Builds a string of exactly length characters, adding one character per loop pass. casing
    ''' picks the letter pool (0 mixed, 1 upper only, 2 lower only) and content picks what is
    ''' appended (0 a letter or a digit at random, 1 digits only, 2 letters only). Every caller here
    ''' passes content 1, so the result is all digits and casing has no effect. For example, length
    ''' 5 gives five single digits such as "40712".
    ''' </summary>
    Private Function Generatestring(length As Integer, content As Integer, casing As Integer) As String
        Dim ra As Random = New Random()
        Dim rs As Random = New Random()
        Dim toget As String = String.Empty
        Dim lowonly As String = "abcdefghijklmnopqrstuvwxyz"
        Dim uponly As String = lowonly.ToUpper()
        Dim charstouse As Char

        ' The loop stops only when the length equals the target exactly. Each pass adds exactly
        ' one character, because Next(0, 9) always returns a single-digit number. A length of 0
        ' returns the empty string at once.
        While toget.Length <> length
            ' A letter is drawn on every pass, even when content will discard it, so both Random
            ' instances advance whatever the content mode.
            Select Case casing
                Case 0
                    Select Case ra.Next(0, 2)
                        Case 0
                            charstouse = lowonly.Substring(rs.Next(0, 25), 1)
                        Case 1
                            charstouse = uponly.Substring(rs.Next(0, 25), 1)
                    End Select
                Case 1
                    charstouse = uponly.Substring(rs.Next(0, 25), 1)
                Case 2
                    charstouse = lowonly.Substring(rs.Next(0, 25), 1)
            End Select

            ' Appending an Integer with &= converts it to its decimal text, which adds one digit
            ' character here.
            Select Case content
                Case 0
                    Select Case ra.Next(0, 2)
                        Case 0
                            toget &= charstouse
                        Case 1
                            toget &= rs.Next(0, 9)
                    End Select
                Case 1
                    toget &= rs.Next(0, 9)
                Case 2
                    toget &= charstouse
            End Select
        End While

        Return toget
    End Function

    ' GET: Home
    Function homepage() As ActionResult
        Return View()
    End Function
    ''' <summary>
    ''' Lists every tray in partytrays.xml, reading the file fresh on each request. DataSet.ReadXml
    ''' infers one table per repeated element, so each "food" element becomes a row whose child
    ''' elements are its columns. Values are copied as text, in file order.
    ''' </summary>
    Function foodtraymenu() As ActionResult
        Dim filepath As String = Server.MapPath("~/database/partytrays.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        ' Every field is converted with ToString, so numeric-looking values such as price stay
        ' strings in the model.
        Dim foodmenu As List(Of partytrays) = ds.Tables("food").DefaultView.ToTable().Rows.Cast(Of DataRow)().[Select](Function(r) New partytrays() With {.ID = r("ID").ToString(), .foodcat = r("foodcat").ToString(), .foodname = r("foodname").ToString(), .foodprice = r("foodprice").ToString()}).ToList()

        Return View(foodmenu)
    End Function
    ''' <summary>
    ''' Looks up one tray by ID among all rows of partytrays.xml and passes it to the view. An
    ''' unknown id gives a Nothing model. foodcat is not copied, so the selected item carries no
    ''' category.
    ''' </summary>
    Function ordertolist(ByVal id As String) As ActionResult
        Dim filepath As String = Server.MapPath("~/database/partytrays.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim Menu As List(Of partytrays) = ds.Tables("food").DefaultView.ToTable().Rows.Cast(Of DataRow)().[Select](Function(r) New partytrays() With {.ID = r("ID").ToString(), .foodname = r("foodname").ToString(), .foodprice = r("foodprice").ToString()}).ToList()
        ' Find returns the first item whose ID text equals id exactly, or Nothing when none does.
        Dim selecteditem = Menu.Find(Function(itemmodel) itemmodel.ID = id)
        Return View(selecteditem)
    End Function
    ''' <summary>
    ''' Adds one tray line to the cart file foodorder.xml and redirects to the cart view. Every line
    ''' written during one visit shares the session's order number.
    ''' </summary>
    <HttpPost()>
    <ValidateAntiForgeryToken()>
    Function ordertolist(id As String, foodqty As String, orderlist As trayoder, order As partytrays) As ActionResult
        ' The posted order is replaced by the item reloaded through the GET overload, so the name
        ' and price come from partytrays.xml rather than from the form. An id not in the menu
        ' leaves order as Nothing, and reading its price then throws.
        order = CType(ordertolist(id), ViewResult).Model
        ' The first add of a session takes this branch and creates the order number. Later adds
        ' take the Else branch, which differs only in reusing the number already stored in
        ' Session.
        If Session("ordernum") = Nothing Then
            Dim ordernum As String
            ' The order number is five random digits followed by the month, day, year, hour,
            ' minute and second of the local clock. Each part is unpadded text, so the length of
            ' the number varies with the time; a single-digit month or minute adds one character
            ' instead of two.
            ordernum = Generatestring(5, 1, 0) & My.Computer.Clock.LocalTime.Month.ToString() & My.Computer.Clock.LocalTime.Day.ToString() & My.Computer.Clock.LocalTime.Year.ToString() & My.Computer.Clock.LocalTime.Hour.ToString() & My.Computer.Clock.LocalTime.Minute.ToString() & My.Computer.Clock.LocalTime.Second.ToString()
            Session("ordernum") = ordernum.ToString
            ViewBag.ordernum = ordernum
            Dim total As String
            ' The subtotal is unit price times quantity, kept as text: a price of 450 and a
            ' quantity of 2 give "900". A price or quantity that is not a number makes
            ' Convert.ToDecimal throw a FormatException.
            total = Convert.ToDecimal(order.foodprice) * Convert.ToDecimal(foodqty).ToString
            Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
            Dim newline As String = Environment.NewLine
            ' Builds the child elements of the new Order as markup text. The item name goes
            ' through SecurityElement.Escape, which turns &, <, > and quotes into entities. The
            ' tag FT marks a tray line. OPEN ORDER is the status that the cart and admin filters
            ' select on. Today is written in the server's date format.
            Dim [structure] As String = "<tag>FT</tag>" & newline &
                               "<Item>" & SecurityElement.Escape(order.foodname) & "</Item>" & newline &
                               "<Quantity>" & foodqty & "</Quantity>" & newline &
                               "<Price>" & order.foodprice & "</Price>" & newline &
                               "<Subtotal>" & total & "</Subtotal>" & newline &
                               "<orderstatus>OPEN ORDER</orderstatus>" & newline &
                               "<ordernumber>" & ordernum & "</ordernumber>" & newline &
                               "<orderdate>" & Today & "</orderdate>"
            ' The file is read twice: the XmlDocument is the copy that gets edited and saved, and
            ' the DataSet read serves only to compute the next ID.
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filepath)
            Dim newDataSet As New DataSet
            newDataSet.ReadXml(filepath)
            ' DataSet.ReadXml names the inferred table after the element, so "Order" here matches
            ' the element name used when appending.
            Dim branchtable As DataView = newDataSet.Tables("Order").DefaultView
            Dim listElement As XmlElement = xmlDoc.SelectSingleNode("foodordering")
            Dim newElement As XmlElement = xmlDoc.CreateElement("Order")
            ' The new ID is one more than the largest existing Order ID, so IDs 1, 2 and 7 give 8.
            ' This needs at least one Order element already in the file for the table and the Max
            ' to have rows.
            newElement.SetAttribute("ID", branchtable.ToTable().AsEnumerable().Max(Function(r) CInt(r("ID"))) + 1)
            ' Assigning InnerXml parses the built text into child elements. Text that is not
            ' well-formed throws an XmlException before anything is saved.
            newElement.InnerXml = [structure]
            listElement.AppendChild(newElement)
            ' Save rewrites the whole file from the in-memory document, including the appended
            ' element.
            xmlDoc.Save(filepath)
            Session("ordernum") = ordernum.ToString
            ' TempData carries the message across the redirect so the cart view can show it on the
            ' next request.
            TempData("InfoMessage") = "Item successfully added to cart."
            Return RedirectToAction("foodtraycartlist", "Home")
        Else
            ' Performs the same write as the first branch, but reuses the session's order number
            ' so the new line joins the existing cart.
            Dim ordernum As String
            ordernum = Session("ordernum").toString
            ViewBag.ordernum = ordernum
            Session("ordernum") = ordernum.ToString
            Dim total As String
            total = Convert.ToDecimal(order.foodprice) * Convert.ToDecimal(foodqty).ToString
            Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
            Dim newline As String = Environment.NewLine
            Dim [structure] As String = "<tag>FT</tag>" & newline &
                               "<Item>" & SecurityElement.Escape(order.foodname) & "</Item>" & newline &
                               "<Quantity>" & foodqty & "</Quantity>" & newline &
                               "<Price>" & order.foodprice & "</Price>" & newline &
                               "<Subtotal>" & total & "</Subtotal>" & newline &
                               "<orderstatus>OPEN ORDER</orderstatus>" & newline &
                               "<ordernumber>" & ordernum & "</ordernumber>" & newline &
                               "<orderdate>" & Today & "</orderdate>"
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filepath)
            Dim newDataSet As New DataSet
            newDataSet.ReadXml(filepath)
            Dim branchtable As DataView = newDataSet.Tables("Order").DefaultView
            Dim listElement As XmlElement = xmlDoc.SelectSingleNode("foodordering")
            Dim newElement As XmlElement = xmlDoc.CreateElement("Order")
            newElement.SetAttribute("ID", branchtable.ToTable().AsEnumerable().Max(Function(r) CInt(r("ID"))) + 1)
            newElement.InnerXml = [structure]
            listElement.AppendChild(newElement)
            xmlDoc.Save(filepath)
            Session("ordernum") = ordernum.ToString
            TempData("InfoMessage") = "Item successfully added to cart."
            Return RedirectToAction("foodtraycartlist", "Home")
        End If
    End Function
    ''' <summary>
    ''' Shows the cart: the rows of foodorder.xml that carry the session's order number and are
    ''' still marked OPEN ORDER. The summed subtotal goes both to the view and to
    ''' Session("ttlfoodprice"), which both checkoutinfo actions read, so the cart must be shown
    ''' before checkout. Without an order number in the session, the visitor is sent to the tray
    ''' menu.
    ''' </summary>
    Function foodtraycartlist(orderlist As trayoder, ttlprice As String, Fullname As String, Address As String, mobile As String, Email As String, Total As String, orderstatus As String, trxnum As String) As ActionResult
        If Session("ordernum") = Nothing Then Return RedirectToAction("foodtraymenu", "Home")
        Dim ordernum As String
        ordernum = Session("ordernum").toString
        Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim myView As DataView = ds.Tables("Order").DefaultView
        ' RowFilter uses DataColumn expression syntax, with the order number placed inside single
        ' quotes as a string literal. Lines whose status was changed by processorder drop out of
        ' the cart.
        myView.RowFilter = "ordernumber = '" & ordernum & "' AND orderstatus = 'OPEN ORDER'"
        ' Each Subtotal text is converted to Decimal and summed, so lines of 900 and 450 give
        ' 1350. An empty cart sums to 0, and a Subtotal that is not a number throws.
        Dim overallprice As Decimal = myView.ToTable().AsEnumerable().Sum(Function(row) Convert.ToDecimal(row("Subtotal")))
        ViewBag.TotalSum = overallprice
        ' The XML element Item maps to the model's Food property. The other columns keep their
        ' names.
        Dim cartitems As List(Of trayoder) = myView.ToTable().Rows.Cast(Of DataRow)().[Select](Function(r) New trayoder() With {.ID = r("ID").ToString(), .Food = r("Item").ToString(), .Quantity = r("Quantity").ToString(), .Price = r("Price").ToString(), .Subtotal = r("Subtotal").ToString()}).ToList()
        Session("ordernum") = ordernum.ToString
        Session("ttlfoodprice") = overallprice
        Return View(cartitems)
    End Function
    ''' <summary>
    ''' Shows a confirmation page for removing a line. The id is looked up only among the current
    ''' session's open lines, so an id from another order or from a closed line yields a Nothing
    ''' model.
    ''' </summary>
    Function removeitem(ByVal id As String) As ActionResult
        If Session("ordernum") = Nothing Then Return RedirectToAction("foodtraymenu", "Home")
        Dim ordernum As String
        ordernum = Session("ordernum").toString
        Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim myView As DataView = ds.Tables("Order").DefaultView
        myView.RowFilter = "ordernumber = '" & ordernum & "' AND orderstatus = 'OPEN ORDER'"
        Dim cartitems As List(Of trayoder) = myView.ToTable().Rows.Cast(Of DataRow)().[Select](Function(r) New trayoder() With {.ID = r("ID").ToString(), .Food = r("Item").ToString(), .Quantity = r("Quantity").ToString(), .Price = r("Price").ToString(), .Subtotal = r("Subtotal").ToString()}).ToList()
        Dim selecteditem = cartitems.Find(Function(itemmodel) itemmodel.ID = id)
        Session("ordernum") = ordernum.ToString
        Return View(selecteditem)
    End Function
    ''' <summary>
    ''' Deletes the Order element whose ID attribute equals id and whose ordernumber equals the
    ''' session's number, so a line belonging to another order is left untouched. The file is saved
    ''' and the message is set even when nothing matched. Any exception returns the view without a
    ''' model.
    ''' </summary>
    <HttpPost>
    <ActionName("removeitem")>
    <ValidateAntiForgeryToken()>
    Function removeitem(ByVal id As String, itemvoid As trayoder) As ActionResult
        Try
            Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
            Dim doc As XmlDocument = New XmlDocument()
            doc.Load(filepath)
            Dim xmlnode As XmlNode
            ' n("ordernumber") is the first child element with that name. An Order without one
            ' makes this throw, which the Catch handles.
            xmlnode = doc.SelectNodes("/foodordering/Order").Cast(Of XmlElement)().FirstOrDefault(Function(n) n.GetAttribute("ID") = id AndAlso n("ordernumber").InnerText = Session("ordernum"))
            If Not xmlnode Is Nothing Then
                xmlnode.ParentNode.RemoveChild(xmlnode)
            End If
            doc.Save(filepath)
            TempData("InfoMessage") = "Item removed successfully."
            Return RedirectToAction("foodtraycartlist")
        Catch
            Return View()
        End Try
    End Function
    ''' <summary>
    ''' Shows the checkout form, passing the order number and the total that foodtraycartlist
    ''' stored. If ttlfoodprice is missing from the session, calling ToString on Nothing throws.
    ''' </summary>
    Function checkoutinfo() As ActionResult
        If Session("ordernum") = Nothing Then Return RedirectToAction("foodtraymenu", "Home")
        Dim ordernum As String
        ordernum = Session("ordernum").toString
        ViewBag.ordernum = ordernum
        Dim totalprice As String = Session("ttlfoodprice").toString
        ViewBag.ttlfoodprice = totalprice
        Session("ttlfoodprice") = totalprice
        Return View()
    End Function
    ''' <summary>
    ''' Records the customer's delivery details in customerinfo.xml and ends the order. The Total
    ''' comes from the session value set by the cart view, not from the form, while ordernumber
    ''' comes from the posted model. Session.Clear afterwards removes ordernum and ttlfoodprice, so
    ''' the next add starts a new order number.
    ''' </summary>
    <HttpPost>
    Function checkoutinfo(custinfo As customerinformation) As ActionResult
        If Session("ordernum") = Nothing Then Return RedirectToAction("foodtraymenu", "Home")
        Dim ordernum As String
        ordernum = Session("ordernum").toString
        ViewBag.ordernum = ordernum
        Dim totalprice As String = Session("ttlfoodprice").toString
        ViewBag.ttlfoodprice = totalprice
        Session("ttlfoodprice") = totalprice
        Dim filepath As String = Server.MapPath("~/database/customerinfo.xml")
        Dim newline As String = Environment.NewLine
        ' The children are written in a fixed order. processorder later changes orderstatus by
        ' position as the tenth child (index 9), so adding or reordering elements here shifts that
        ' index.
        Dim [structure] As String = "<ordernumber>" & SecurityElement.Escape(custinfo.ordernumber) & "</ordernumber>" & newline &
                                  "<Fullname>" & SecurityElement.Escape(custinfo.Fullname) & "</Fullname>" & newline &
                                  "<Address>" & SecurityElement.Escape(custinfo.Address) & "</Address>" & newline &
                                  "<Mobile>" & SecurityElement.Escape(custinfo.Mobile) & "</Mobile>" & newline &
                                  "<email>" & SecurityElement.Escape(custinfo.email) & "</email>" & newline &
                                  "<Total>" & totalprice & "</Total>" & newline &
                                  "<orderdate>" & Today & "</orderdate>" & newline &
                                  "<deliverydate>" & SecurityElement.Escape(custinfo.deliverydate) & "</deliverydate>" & newline &
                                  "<deliverytime>" & SecurityElement.Escape(custinfo.deliverytime) & "</deliverytime>" & newline &
                                  "<orderstatus>OPEN ORDER</orderstatus>"
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(filepath)
        Dim newDataSet As New DataSet
        newDataSet.ReadXml(filepath)
        Dim branchtable As DataView = newDataSet.Tables("customer").DefaultView
        Dim listElement As XmlElement = xmlDoc.SelectSingleNode("customerinformation")
        Dim newElement As XmlElement = xmlDoc.CreateElement("customer")
        ' The ID is the current number of customer rows plus one, so with 3 customers the new
        ' record gets 4.
        newElement.SetAttribute("ID", branchtable.Count + 1)
        newElement.InnerXml = [structure]
        listElement.AppendChild(newElement)
        Try
            xmlDoc.Save(filepath)
        Catch ex As Exception
            Throw
        End Try
        Session("ordernum") = ordernum.ToString
        TempData("InfoMessage") = "Order submitted successfully."
        Session.Clear()
        Return RedirectToAction("foodtraymenu", "Home")
    End Function
    ''' <summary>
    ''' Drops the whole cart. It removes every Order under the root whose ordernumber contains the
    ''' session's number, whatever the line's status, saves the file, then clears the session so the
    ''' next add creates a new number.
    ''' </summary>
    Function cancelorder() As ActionResult
        If Session("ordernum") = Nothing Then Return RedirectToAction("foodtraymenu", "Home")
        Dim ordernum As String
        ordernum = Session("ordernum").toString
        Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(filepath)
        ' XPath contains() is a substring test, not an equality test. The order number is spliced
        ' into the query as a quoted string literal.
        For Each n As XmlNode In (doc.SelectNodes("/foodordering" & "/Order[contains(ordernumber, '" & ordernum & "')]"))
            doc.DocumentElement.RemoveChild(n)
        Next
        doc.Save(filepath)
        TempData("InfoMessage") = "Order cancelled successfully."
        Session.Clear()
        Return RedirectToAction("foodtraymenu", "Home")
    End Function
    ''' <summary>
    ''' NonAction keeps MVC from exposing this helper as a URL. Each row becomes an item built from
    ''' the two named columns.
    ''' </summary>
    <NonAction>
    Function ToSelectList(ByVal table As DataTable, ByVal valueField As String, ByVal textField As String) As SelectList
        Dim list As New List(Of SelectListItem)()
        For Each row As DataRow In table.Rows
            list.Add(New SelectListItem() With {.Text = row(textField).ToString(), .Value = row(valueField).ToString()})
        Next
        ' The SelectList uses Text as both the value and the display field, so the value posted
        ' back is the textField column. The single caller passes the same column for both.
        Return New SelectList(list, "Text", "Text")
    End Function

    ''' <summary>
    ''' Lists every party package from partypackage.xml. The Packinclusion column feeds
    ''' packdescription.
    ''' </summary>
    Function foodpacksmenu() As ActionResult
        Dim filepath As String = Server.MapPath("~/database/partypackage.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim foodmenu As List(Of partypackage) = ds.Tables("Package").DefaultView.ToTable().Rows.Cast(Of DataRow)().[Select](Function(r) New partypackage() With {.ID = r("ID").ToString(), .packname = r("Packname").ToString(), .packdescription = r("Packinclusion").ToString(), .packprice = r("packprice").ToString()}).ToList()
        Return View(foodmenu)
    End Function
    ''' <summary>
    ''' Looks up one package by ID. The POST overload calls this to reload the item, and an unknown
    ''' id yields a Nothing model.
    ''' </summary>
    Function orderlist(ByVal id As String) As ActionResult
        Dim filepath As String = Server.MapPath("~/database/partypackage.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim Menu As List(Of partypackage) = ds.Tables("Package").DefaultView.ToTable().Rows.Cast(Of DataRow)().[Select](Function(r) New partypackage() With {.ID = r("ID").ToString(), .packname = r("Packname").ToString(), .packdescription = r("Packinclusion").ToString(), .packprice = r("packprice").ToString()}).ToList()
        Dim selecteditem = Menu.Find(Function(itemmodel) itemmodel.ID = id)
        Return View(selecteditem)
    End Function
    ''' <summary>
    ''' Follows the same flow as the tray add, but for packages. Lines go into the same
    ''' foodorder.xml and cart, marked with tag FP instead of FT, so the cart shows trays and
    ''' packages together.
    ''' </summary>
    <HttpPost()>
    <ValidateAntiForgeryToken()>
    Function orderlist(id As String, foodqty As String, ordertolist As trayoder, order As partypackage) As ActionResult
        ' The package is reloaded from partypackage.xml, replacing the posted model, so its name
        ' and price come from the file.
        order = CType(orderlist(id), ViewResult).Model
        If Session("ordernum") = Nothing Then
            Dim ordernum As String
            ordernum = Generatestring(5, 1, 0) & My.Computer.Clock.LocalTime.Month.ToString() & My.Computer.Clock.LocalTime.Day.ToString() & My.Computer.Clock.LocalTime.Year.ToString() & My.Computer.Clock.LocalTime.Hour.ToString() & My.Computer.Clock.LocalTime.Minute.ToString() & My.Computer.Clock.LocalTime.Second.ToString()
            Session("ordernum") = ordernum.ToString
            ViewBag.ordernum = ordernum
            Dim total As String
            ' Multiplies the package price by the quantity; for example, 2500 and 3 give "7500".
            total = Convert.ToDecimal(order.packprice) * Convert.ToDecimal(foodqty).ToString
            Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
            Dim newline As String = Environment.NewLine
            Dim [structure] As String = "<tag>FP</tag>" & newline &
                               "<Item>" & SecurityElement.Escape(order.packname) & "</Item>" & newline &
                               "<Quantity>" & foodqty & "</Quantity>" & newline &
                               "<Price>" & order.packprice & "</Price>" & newline &
                               "<Subtotal>" & total & "</Subtotal>" & newline &
                               "<orderstatus>OPEN ORDER</orderstatus>" & newline &
                               "<ordernumber>" & ordernum & "</ordernumber>" & newline &
                               "<orderdate>" & Today & "</orderdate>"
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filepath)
            Dim newDataSet As New DataSet
            newDataSet.ReadXml(filepath)
            Dim branchtable As DataView = newDataSet.Tables("Order").DefaultView
            Dim listElement As XmlElement = xmlDoc.SelectSingleNode("foodordering")
            Dim newElement As XmlElement = xmlDoc.CreateElement("Order")
            ' As with trays, the next ID is the largest existing Order ID plus one across both
            ' kinds of line, since they share one file.
            newElement.SetAttribute("ID", branchtable.ToTable().AsEnumerable().Max(Function(r) CInt(r("ID"))) + 1)
            newElement.InnerXml = [structure]
            listElement.AppendChild(newElement)
            Try
                xmlDoc.Save(filepath)
            Catch ex As Exception
                Throw
            End Try
            Session("ordernum") = ordernum.ToString
            TempData("InfoMessage") = "Item successfully added to cart."
            Return RedirectToAction("foodtraycartlist", "Home")
        Else
            ' Reuses the session's order number so the package line joins the open cart.
            Dim ordernum As String
            ordernum = Session("ordernum").toString
            ViewBag.ordernum = ordernum
            Session("ordernum") = ordernum.ToString
            Dim total As String
            total = Convert.ToDecimal(order.packprice) * Convert.ToDecimal(foodqty).ToString
            Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
            Dim newline As String = Environment.NewLine
            Dim [structure] As String = "<tag>FP</tag>" & newline &
                               "<Item>" & SecurityElement.Escape(order.packname) & "</Item>" & newline &
                               "<Quantity>" & foodqty & "</Quantity>" & newline &
                               "<Price>" & order.packprice & "</Price>" & newline &
                               "<Subtotal>" & total & "</Subtotal>" & newline &
                               "<orderstatus>OPEN ORDER</orderstatus>" & newline &
                               "<ordernumber>" & ordernum & "</ordernumber>" & newline &
                               "<orderdate>" & Today & "</orderdate>"
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filepath)
            Dim newDataSet As New DataSet
            newDataSet.ReadXml(filepath)
            Dim branchtable As DataView = newDataSet.Tables("Order").DefaultView
            Dim listElement As XmlElement = xmlDoc.SelectSingleNode("foodordering")
            Dim newElement As XmlElement = xmlDoc.CreateElement("Order")
            newElement.SetAttribute("ID", branchtable.ToTable().AsEnumerable().Max(Function(r) CInt(r("ID"))) + 1)
            newElement.InnerXml = [structure]
            listElement.AppendChild(newElement)
            Try
                xmlDoc.Save(filepath)
            Catch ex As Exception
                Throw
            End Try
            Session("ordernum") = ordernum.ToString
            TempData("InfoMessage") = "Item successfully added to cart."
            Return RedirectToAction("foodtraycartlist", "Home")
        End If
    End Function

    Function cateringmenu() As ActionResult
        Return View()
    End Function
    ''' <summary>
    ''' Fills the guest-count drop-down from the guest column of the details rows in
    ''' cateringtable.xml. The chosen text is what the POST uses to find the price row.
    ''' </summary>
    Function cateringbooking() As ActionResult
        Dim ds As New DataSet
        ds.ReadXml(Server.MapPath("~/database/cateringtable.xml"))
        ViewBag.numguest = ToSelectList(ds.Tables("details"), "guest", "guest")
        Return View()
    End Function
    ''' <summary>
    ''' Records a catering booking in cateringpackage.xml. The amount is looked up rather than
    ''' posted. The two branches differ only in whether the order number is created here or reused
    ''' from the session. Both branches clear the session at the end.
    ''' </summary>
    <HttpPost()>
    <ValidateAntiForgeryToken()>
    Function cateringbooking(catering As cateringpackage) As ActionResult
        If Session("ordernum") = Nothing Then
            Dim ordernum As String
            ordernum = Generatestring(5, 1, 0) & My.Computer.Clock.LocalTime.Month.ToString() & My.Computer.Clock.LocalTime.Day.ToString() & My.Computer.Clock.LocalTime.Year.ToString() & My.Computer.Clock.LocalTime.Hour.ToString() & My.Computer.Clock.LocalTime.Minute.ToString() & My.Computer.Clock.LocalTime.Second.ToString()
            Session("ordernum") = ordernum.ToString

            Dim filepath As String = Server.MapPath("~/database/cateringtable.xml")
            Dim doc As XmlDocument = New XmlDocument()
            doc.Load(filepath)
            Dim xmlnode As XmlNode
            ' Selects the first details row whose guest text contains the posted numguest. The
            ' value is spliced into the XPath as a quoted literal.
            xmlnode = doc.SelectSingleNode("/cateringdetails" & "/details[contains(guest, '" & catering.numguest & "')]")
            ' The package name picks a child by position: SIGNATURE reads index 1, PREMIUM index 2
            ' and ELITE index 3. If no details row matched, xmlnode is Nothing and reading its
            ' children throws.
            If catering.package = "SIGNATURE" Then
                Dim subnode As String
                subnode = xmlnode.ChildNodes(1).InnerText
                Session("ttlprice") = subnode.ToString
            ElseIf catering.package = "PREMIUM" Then
                Dim subnode As String
                subnode = xmlnode.ChildNodes(2).InnerText
                Session("ttlprice") = subnode.ToString
            ElseIf catering.package = "ELITE" Then
                Dim subnode As String
                subnode = xmlnode.ChildNodes(3).InnerText
                Session("ttlprice") = subnode.ToString
            End If
            ' A package other than the three names leaves Session("ttlprice") as it was. After an
            ' earlier Session.Clear the value is missing, and building the amount below then
            ' throws.
            Dim filepaths As String = Server.MapPath("~/database/cateringpackage.xml")
            Dim newline As String = Environment.NewLine
            Dim [structure] As String = "<ordernumber>" & ordernum & "</ordernumber>" & newline &
                               "<fullname>" & SecurityElement.Escape(catering.fullname) & "</fullname>" & newline &
                               "<address>" & SecurityElement.Escape(catering.address) & "</address>" & newline &
                               "<mobile>" & SecurityElement.Escape(catering.mobile) & "</mobile>" & newline &
                               "<emailaddress>" & SecurityElement.Escape(catering.emailaddress) & "</emailaddress>" & newline &
                               "<orderdate>" & Today & "</orderdate>" & newline &
                               "<eventdate>" & SecurityElement.Escape(catering.eventdate) & "</eventdate>" & newline &
                               "<time>" & SecurityElement.Escape(catering.time) & "</time>" & newline &
                               "<numguest>" & SecurityElement.Escape(catering.numguest) & "</numguest>" & newline &
                               "<packages>" & SecurityElement.Escape(catering.package) & "</packages>" & newline &
                               "<notes>" & SecurityElement.Escape(catering.notes) & "</notes>" & newline &
                               "<status>OPEN ORDER</status>" & newline &
                               "<amount>" & Session("ttlprice").ToString & "</amount>"
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filepaths)
            Dim newDataSet As New DataSet
            newDataSet.ReadXml(filepaths)
            Dim branchtable As DataView = newDataSet.Tables("package").DefaultView
            Dim listElement As XmlElement = xmlDoc.SelectSingleNode("cateringpackage")
            Dim newElement As XmlElement = xmlDoc.CreateElement("package")
            ' The ID is the booking row count plus one, so 5 existing bookings give 6.
            newElement.SetAttribute("ID", branchtable.Count + 1)
            newElement.InnerXml = [structure]
            listElement.AppendChild(newElement)
            Try
                xmlDoc.Save(filepaths)
            Catch ex As Exception
                Throw
            End Try
            Session("ordernum") = ordernum.ToString
            TempData("InfoMessage") = "Booking send succesfully."
            ' Clearing the session ends this booking's number, so the next booking or food add
            ' starts with a fresh one.
            Session.Clear()
            Return RedirectToAction("cateringmenu", "Home")
        Else
            ' A booking made while a food cart is open reuses that cart's order number. The Clear
            ' at the end then detaches the cart from the session.
            Dim ordernum As String
            ordernum = Session("ordernum").toString
            ViewBag.ordernum = ordernum
            Session("ordernum") = ordernum.ToString

            Dim filepath As String = Server.MapPath("~/database/cateringtable.xml")
            Dim doc As XmlDocument = New XmlDocument()
            doc.Load(filepath)
            Dim xmlnode As XmlNode
            xmlnode = doc.SelectSingleNode("/cateringdetails" & "/details[contains(guest, '" & catering.numguest & "')]")
            If catering.package = "SIGNATURE" Then
                Dim subnode As String
                subnode = xmlnode.ChildNodes(1).InnerText
                Session("ttlprice") = subnode.ToString
            ElseIf catering.package = "PREMIUM" Then
                Dim subnode As String
                subnode = xmlnode.ChildNodes(2).InnerText
                Session("ttlprice") = subnode.ToString
            ElseIf catering.package = "ELITE" Then
                Dim subnode As String
                subnode = xmlnode.ChildNodes(3).InnerText
                Session("ttlprice") = subnode.ToString
            End If
            Dim filepaths As String = Server.MapPath("~/database/cateringpackage.xml")
            Dim newline As String = Environment.NewLine
            Dim [structure] As String = "<ordernumber>" & ordernum & "</ordernumber>" & newline &
                               "<fullname>" & SecurityElement.Escape(catering.fullname) & "</fullname>" & newline &
                               "<address>" & SecurityElement.Escape(catering.address) & "</address>" & newline &
                               "<mobile>" & SecurityElement.Escape(catering.mobile) & "</mobile>" & newline &
                               "<emailaddress>" & SecurityElement.Escape(catering.emailaddress) & "</emailaddress>" & newline &
                               "<orderdate>" & Today & "</orderdate>" & newline &
                               "<eventdate>" & SecurityElement.Escape(catering.eventdate) & "</eventdate>" & newline &
                               "<time>" & SecurityElement.Escape(catering.time) & "</time>" & newline &
                               "<numguest>" & SecurityElement.Escape(catering.numguest) & "</numguest>" & newline &
                               "<packages>" & SecurityElement.Escape(catering.package) & "</packages>" & newline &
                               "<notes>" & SecurityElement.Escape(catering.notes) & "</notes>" & newline &
                               "<status>OPEN ORDER</status>" & newline &
                               "<amount>" & Session("ttlprice").ToString & "</amount>"
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filepaths)
            Dim newDataSet As New DataSet
            newDataSet.ReadXml(filepaths)
            Dim branchtable As DataView = newDataSet.Tables("package").DefaultView
            Dim listElement As XmlElement = xmlDoc.SelectSingleNode("cateringpackage")
            Dim newElement As XmlElement = xmlDoc.CreateElement("package")
            newElement.SetAttribute("ID", branchtable.Count + 1)
            newElement.InnerXml = [structure]
            listElement.AppendChild(newElement)
            Try
                xmlDoc.Save(filepaths)
            Catch ex As Exception
                Throw
            End Try
            Session("ordernum") = ordernum.ToString
            TempData("InfoMessage") = "Booking send succesfully."
            Session.Clear()
            Return RedirectToAction("cateringmenu", "Home")
        End If
    End Function

    Function secpassage() As ActionResult
        Return View()
    End Function
    ''' <summary>
    ''' Handles admin log-in. The posted username and password are compared with the first and
    ''' second child of the user element that has that fixed ID in userpass.xml. A match stores the
    ''' username in Session("admin"), which every admin action checks. Either outcome redirects with
    ''' a message. If no such element exists, nodes is Nothing and this throws.
    ''' </summary>
    <HttpPost>
    <ValidateAntiForgeryToken()>
    Function secpassage(userlog As userpass, username As String, password As String, message As String) As ActionResult
        Dim filepaths As String = Server.MapPath("~/database/userpass.xml")
        Dim docs As XmlDocument = New XmlDocument()
        docs.Load(filepaths)
        Dim nodes As XmlNode = docs.SelectSingleNode("/userpass" & "/user[@ID='solrirex']")
        Dim usernames As String = nodes.ChildNodes(0).InnerText
        Dim passwords As String = nodes.ChildNodes(1).InnerText
        If username = usernames And password = passwords Then
            Session("admin") = usernames
            TempData("InfoMessage") = "Log in successful."
            Return RedirectToAction("mydashboard", "Home")
        Else
            TempData("InfoMessage") = "Log in failed."
            Return RedirectToAction("secpassage", "Home")
        End If
    End Function

    ''' <summary>
    ''' The admin pages begin with the same guard: without Session("admin") they redirect to the
    ''' log-in form.
    ''' </summary>
    Function mydashboard() As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Return View()
    End Function

    ''' <summary>
    ''' Lists the checkout records in customerinfo.xml that are still marked OPEN ORDER. Changing
    ''' the status through processorder removes a record from this list.
    ''' </summary>
    Function foodorderdetails() As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Dim filepath As String = Server.MapPath("~/database/customerinfo.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim myView As DataView = ds.Tables("customer").DefaultView
        myView.RowFilter = "orderstatus = 'OPEN ORDER'"
        Dim foodorders As List(Of customerinformation) = myView.ToTable.Rows.Cast(Of DataRow)().[Select](Function(r) New customerinformation() With {.ID = r("ID").ToString(), .ordernumber = r("ordernumber").ToString(), .Fullname = r("Fullname").ToString(), .Address = r("Address").ToString(), .Mobile = r("Mobile").ToString(), .email = r("email").ToString(), .Total = r("Total").ToString(), .orderdate = r("orderdate").ToString(), .deliverydate = r("deliverydate").ToString(), .deliverytime = r("deliverytime").ToString(), .orderstatus = r("orderstatus").ToString()}).ToList()
        Return View(foodorders)
    End Function
    ''' <summary>
    ''' Here id is an order number, not a row ID. Every line of that order is listed, whatever its
    ''' status.
    ''' </summary>
    Function foodorderlist(ByVal id As String) As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim myView As DataView = ds.Tables("Order").DefaultView
        myView.RowFilter = "ordernumber = '" & id & "'"
        Dim foodorders As List(Of trayoder) = myView.ToTable.Rows.Cast(Of DataRow)().[Select](Function(r) New trayoder() With {.ID = r("ID").ToString(), .Food = r("Item").ToString(), .Quantity = r("Quantity").ToString(), .Price = r("Price").ToString(), .Subtotal = r("Subtotal").ToString(), .orderstatus = r("orderstatus").ToString(), .ordernumber = r("ordernumber").ToString(), .orderdate = r("orderdate").ToString()}).ToList()
        Return View(foodorders)
    End Function

    ''' <summary>
    ''' Loads the checkout record for one order number so the admin can edit it. The filter and Find
    ''' both require an exact match, so an unknown number yields a Nothing model.
    ''' </summary>
    <HttpGet>
    Function processorder(ByVal id As String) As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Dim filepath As String = Server.MapPath("~/database/customerinfo.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim myView As DataView = ds.Tables("customer").DefaultView
        myView.RowFilter = "ordernumber = '" & id & "'"
        Dim foodorders As List(Of customerinformation) = myView.ToTable.Rows.Cast(Of DataRow)().[Select](Function(r) New customerinformation() With {.ID = r("ID").ToString(), .ordernumber = r("ordernumber").ToString(), .Fullname = r("Fullname").ToString(), .Address = r("Address").ToString(), .Mobile = r("Mobile").ToString(), .email = r("email").ToString(), .Total = r("Total").ToString(), .orderdate = r("orderdate").ToString(), .deliverydate = r("deliverydate").ToString(), .deliverytime = r("deliverytime").ToString(), .orderstatus = r("orderstatus").ToString()}).ToList()
        Dim selecteditem = foodorders.Find(Function(itemmodel) itemmodel.ordernumber = id)
        Return View(selecteditem)
    End Function
    ''' <summary>
    ''' Applies the posted orderstatus to one order in two files. customerinfo.xml is saved before
    ''' foodorder.xml is touched, so a failure in the second part leaves the first change saved. Any
    ''' exception returns the view without a model.
    ''' </summary>
    <HttpPost()>
    <ValidateAntiForgeryToken()>
    Function processorder(ByVal id As String, ByVal custinfo As customerinformation) As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Try

            Dim filepaths As String = Server.MapPath("~/database/customerinfo.xml")
            Dim docs As XmlDocument = New XmlDocument()
            docs.Load(filepaths)
            ' This finds the first customer whose ordernumber contains id, a substring match,
            ' unlike the exact comparison used for the order lines below.
            Dim nodes As XmlNode = docs.SelectSingleNode("/customerinformation" & "/customer[contains(ordernumber, '" & id & "')]")
            ' Index 9 is orderstatus in the child order that checkoutinfo writes. No match leaves
            ' nodes as Nothing, and this throws into the Catch.
            nodes.ChildNodes(9).InnerText = custinfo.orderstatus
            docs.Save(filepaths)

            Dim filepath As String = Server.MapPath("~/database/foodorder.xml")
            Dim doc As XmlDocument = New XmlDocument()
            doc.Load(filepath)
            Dim xmlnodelist As XmlNodeList = doc.SelectNodes("/foodordering/Order")
            ' Every Order line whose ordernumber equals id exactly gets the new status. Any status
            ' other than OPEN ORDER drops those lines from the cart filter.
            For Each element As XmlElement In xmlnodelist
                If element("ordernumber").InnerText = id Then
                    element("orderstatus").InnerText = custinfo.orderstatus
                End If
            Next
            doc.Save(filepath)
            TempData("InfoMessage") = "Order information processed successfully"
            Return RedirectToAction("foodorderdetails")
        Catch
            Return View()
        End Try
    End Function
    ''' <summary>
    ''' Lists catering bookings whose status is OPEN ORDER. The XML element packages maps to the
    ''' model's package property.
    ''' </summary>
    Function cateringbookinglist() As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Dim filepath As String = Server.MapPath("~/database/cateringpackage.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim myView As DataView = ds.Tables("package").DefaultView
        myView.RowFilter = "status = 'OPEN ORDER'"
        Dim cateringdetails As List(Of cateringpackage) = myView.ToTable.Rows.Cast(Of DataRow)().[Select](Function(r) New cateringpackage() With {.ID = r("ID").ToString(), .ordernumber = r("ordernumber").ToString(), .fullname = r("fullname").ToString(), .address = r("address").ToString(), .mobile = r("mobile").ToString(), .emailaddress = r("emailaddress").ToString(), .orderdate = r("orderdate").ToString(), .eventdate = r("eventdate").ToString(), .time = r("time").ToString(), .numguest = r("numguest").ToString(), .package = r("packages").ToString(), .notes = r("notes").ToString(), .status = r("status").ToString(), .amount = r("amount").ToString()}).ToList()
        Return View(cateringdetails)
    End Function
    ''' <summary>
    ''' Shows one booking by its ID attribute, searched across all bookings whatever their status.
    ''' An unknown id gives a Nothing model.
    ''' </summary>
    Function cateringbookingdetails(ByVal id As String) As ActionResult
        If Session("admin") Is Nothing Then Return RedirectToAction("secpassage", "Home")
        Dim filepath As String = Server.MapPath("~/database/cateringpackage.xml")
        Dim ds As New DataSet
        ds.ReadXml(filepath)
        Dim cateringdetails As List(Of cateringpackage) = ds.Tables("package").DefaultView.ToTable.Rows.Cast(Of DataRow)().[Select](Function(r) New cateringpackage() With {.ID = r("ID").ToString(), .ordernumber = r("ordernumber").ToString(), .fullname = r("fullname").ToString(), .address = r("address").ToString(), .mobile = r("mobile").ToString(), .emailaddress = r("emailaddress").ToString(), .orderdate = r("orderdate").ToString(), .eventdate = r("eventdate").ToString(), .time = r("time").ToString(), .numguest = r("numguest").ToString(), .package = r("packages").ToString(), .notes = r("notes").ToString(), .status = r("status").ToString(), .amount = r("amount").ToString()}).ToList()
        Dim selecteditem = cateringdetails.Find(Function(itemmodel) itemmodel.ID = id)
        Return View(selecteditem)
    End Function

    Function termsandconditions() As ActionResult
        Return View()
    End Function
    Function frequentlyaskedquestion() As ActionResult
        Return View()
    End Function

End Class
