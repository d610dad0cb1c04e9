Getting Started
Recipes
