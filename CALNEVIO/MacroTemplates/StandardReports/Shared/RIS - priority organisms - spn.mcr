Macro name = RIS - priority organisms - spn
Study = %RIS
Organisms = spn
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_RIS - priority organisms - spn.txt)
