Macro name = Gram positive by age group
Study = Susceptibility summary (Rows = AGE, Columns = {StatisticsVariables})
Organisms = GM+
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram positive by age group.txt)
