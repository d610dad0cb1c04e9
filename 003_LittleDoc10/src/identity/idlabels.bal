"First Name"
"Last Name"
