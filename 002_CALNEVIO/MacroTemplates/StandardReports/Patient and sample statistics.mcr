Macro name = Patient and sample statistics
Study = Isolate listing summary
Organisms = ALL
One per patient, unit = By patient, First isolate
