<h1>Frequently Asked Questions</h1>
<h3>How do I order?</h3>
<p>Add party trays or party packages to your cart, then check out with your delivery details.</p>
<h3>How do I book catering?</h3>
<p>Open the catering page and fill in the booking form; we will call you to confirm.</p>
