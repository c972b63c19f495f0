Macro name = GLASS-Fungi measurements
Study = Isolate listing
Organisms = ALL
