"LittleDoc"
