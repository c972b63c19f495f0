Macro name = GARRARIX measurements
Study = Isolate listing
Organisms = ALL
//GARRARIX origin filter
//GARRARIX specimen date filter
