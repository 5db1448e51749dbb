// The identify tool's script.
