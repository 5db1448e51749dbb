// Loaded by the home page with its other scripts; the pages call nothing by name from it.
