// The measure tool's script.
