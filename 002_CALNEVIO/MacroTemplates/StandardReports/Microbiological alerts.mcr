Macro name = Microbiological alerts
Study = Isolate alerts
Organisms = ALL
