Macro name = RIS - eco
Study = %RIS
Organisms = eco
One per patient, unit = By patient, First isolate
Graph: Column = {NUMBERTESTED} ({SessionKey}_RIS - eco.png|Escherichia coli)
Output = Text File ({SessionKey}_RIS - eco.txt)
