Macro name = RIS - ALL
Study = %RIS
Organisms = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_RIS - ALL.txt)
