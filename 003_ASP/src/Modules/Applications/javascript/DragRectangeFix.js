// Loaded by the Layers step with its other scripts; the pages call nothing by name from it.
