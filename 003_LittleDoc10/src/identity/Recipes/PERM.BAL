"Boil an egg"
"Boil it for eight minutes."
"Make tea"
"Pour hot water over the #'#green#'# tea."
