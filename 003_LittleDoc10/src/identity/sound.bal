"Off"
