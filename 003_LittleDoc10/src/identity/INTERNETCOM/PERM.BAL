"Visit our web site"
"http://www.software.example/"
