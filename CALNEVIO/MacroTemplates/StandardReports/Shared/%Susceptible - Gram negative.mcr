Macro name = Gram negative
Study = Susceptibility summary (Columns = {StatisticsVariables})
Organisms = GM-
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram negative.txt)
