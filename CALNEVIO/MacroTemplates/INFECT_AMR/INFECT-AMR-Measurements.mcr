Macro name = INFECT-AMR measurements
Study = Isolate listing
Organisms = ALL
