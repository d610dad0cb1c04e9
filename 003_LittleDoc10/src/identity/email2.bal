"none"
