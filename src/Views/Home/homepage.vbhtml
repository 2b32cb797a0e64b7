<h1>Welcome to SOLRIREX Party Food</h1>
<p>Party trays, party packages and catering for every celebration. Choose from the menu above to start your order.</p>
