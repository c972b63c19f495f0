Macro name = Organism and antibiotic statistics
Study = %RIS
Organisms = ALL
One per patient, unit = By patient, First isolate
