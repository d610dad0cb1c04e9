"0","Admin"
