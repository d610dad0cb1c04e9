"Write to us"
"support@software.example"
