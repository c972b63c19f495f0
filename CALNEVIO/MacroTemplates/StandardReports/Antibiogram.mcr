Macro name = Antibiogram
Study = %RIS
Organisms = ALL
One per patient, unit = By patient, First isolate
