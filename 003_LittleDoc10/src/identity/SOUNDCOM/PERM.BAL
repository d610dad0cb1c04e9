"Play a sound"
"identity\showme.wav"
