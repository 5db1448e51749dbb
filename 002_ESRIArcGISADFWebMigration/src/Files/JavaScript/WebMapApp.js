// The web mapping application's script.
