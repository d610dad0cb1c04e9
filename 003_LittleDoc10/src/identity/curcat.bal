Getting Started
